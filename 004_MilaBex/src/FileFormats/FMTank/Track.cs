using System;
using System.Collections.Generic;
using System.Drawing;

namespace MilaBex.FileFormats.FMTank
{
    /// <summary>
    /// One scanned track of a plate. Start and Finish are in plate coordinates: X along the plate
    /// length, Y across it.
    /// </summary>
    public class Track
    {
        public int Number;
        public bool Transverse;

        /// <summary>
        /// True when the scan moved away from the datum, so the distances grow row by row.
        /// </summary>
        public bool FromDatum = true;

        public Point Start;
        public Point Finish;

        /// <summary>
        /// Sensors across the track, per surface.
        /// </summary>
        public int NumberOfSensors = 64;

        /// <summary>
        /// Base64 of little-endian 32-bit floats, row after row. Each row holds 1 +
        /// 2 * NumberOfSensors values: the distance in mm, then the top surface losses in %, then
        /// the bottom surface losses in %.
        /// </summary>
        public string Data;

        public List<float[]> GetRows()
        {
            var rows = new List<float[]>();
            if (string.IsNullOrEmpty(Data)) return rows;
            var bytes = Convert.FromBase64String(Data);
            var rowLength = 1 + 2 * NumberOfSensors;
            for (var offset = 0; offset + rowLength * 4 <= bytes.Length; offset += rowLength * 4)
            {
                var row = new float[rowLength];
                for (var i = 0; i < rowLength; i++) row[i] = BitConverter.ToSingle(bytes, offset + i * 4);
                rows.Add(row);
            }
            return rows;
        }
    }
}
