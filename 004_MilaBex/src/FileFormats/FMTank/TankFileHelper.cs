using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Serialization;
using MilaBex.Imaging;

namespace MilaBex.FileFormats.FMTank
{
    /// <summary>
    /// Loads inspections and exports them as the text files Floormap VS imports: a .ivs tank
    /// header, and per plate one file for each surface.
    /// </summary>
    public static class TankFileHelper
    {
        /// <summary>
        /// Column of the first channel value in an exported reading row, where the importer starts
        /// reading. The columns between the distance and this one hold "000", no reading.
        /// </summary>
        public const int FirstChannelColumn = 131;

        public const string TrackDataMarker = "************ TrackData ************";

        /// <summary>
        /// Plates waiting to be written. The export methods fill it and ExportFileQueue2Queue
        /// workers drain it until CompleteAdding is called.
        /// </summary>
        public static readonly BlockingCollection<ConvertFile> ConvertFileQueue = new BlockingCollection<ConvertFile>();

        private static readonly string NoReadings = string.Concat(Enumerable.Repeat(" 000", FirstChannelColumn - 1));
        private static FrmExportStatus _statusWindow;
        private static Thread _statusThread;
        private static int _queued;
        private static int _converted;

        public class ConvertFile
        {
            public Plate Plate;
            public Tank Tank;

            /// <summary>
            /// Path of the output files without their extension.
            /// </summary>
            public string OutputBase;
        }

        /// <summary>
        /// Loads the inspection header; the plates stay in their own files. With showErrors a
        /// failure shows a message and gives null, otherwise it throws.
        /// </summary>
        public static Tank LoadEmptyTank(string fileName, bool showErrors)
        {
            var tank = (Tank) Load(fileName, typeof(Tank), showErrors);
            if (tank != null) tank.Name = Path.GetFileNameWithoutExtension(fileName);
            return tank;
        }

        public static Plate LoadPlate(string fileName, Type plateType, bool showErrors)
        {
            var plate = (Plate) Load(fileName, plateType, showErrors);
            if (plate != null) plate.FileName = fileName;
            return plate;
        }

        private static object Load(string fileName, Type type, bool showErrors)
        {
            try
            {
                using (var reader = new StreamReader(fileName))
                {
                    return new XmlSerializer(type).Deserialize(reader);
                }
            }
            catch (Exception e) when (showErrors)
            {
                MessageBox.Show("Error loading " + fileName + "\n" + e.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return null;
            }
        }

        /// <summary>
        /// Writes the tank header and queues every plate file found below
        /// inspectionsFolder\&lt;tank name&gt; as r&lt;row&gt;p&lt;plate&gt; or A&lt;number&gt;.
        /// </summary>
        public static void ExportToReporting(string outputFolder, Tank tank, string inspectionsFolder, bool showStatus)
        {
            if (showStatus) StartStatusThread();
            WriteTankHeader(Path.Combine(outputFolder, tank.Name + ".ivs"), tank);
            var files = Directory.GetFiles(Path.Combine(inspectionsFolder, tank.Name), "*", SearchOption.AllDirectories);
            foreach (var file in files.OrderBy(f => f, StringComparer.Ordinal))
            {
                var name = file.ToLower();
                Plate plate;
                if (name.EndsWith(".fm3annular")) plate = LoadPlate(file, typeof(AnnularPlate), false);
                else if (name.EndsWith(".fm3rectangular")) plate = LoadPlate(file, typeof(RectangularPlate), false);
                else continue;
                var rectangular = plate as RectangularPlate;
                var outputName = rectangular != null ? "r" + rectangular.Row + "p" + rectangular.Number : "A" + plate.Number;
                Enqueue(plate, tank, Path.Combine(outputFolder, outputName));
            }
        }

        /// <summary>
        /// Queues one plate, named after its file without the dashes (R1-P2 gives R1P2).
        /// </summary>
        public static void ExportSinglePlate(string outputFolder, Plate plate, Tank tank)
        {
            Directory.CreateDirectory(outputFolder);
            var name = Path.GetFileNameWithoutExtension(plate.FileName).Replace("-", "");
            Enqueue(plate, tank, Path.Combine(outputFolder, name));
        }

        private static void Enqueue(Plate plate, Tank tank, string outputBase)
        {
            Interlocked.Increment(ref _queued);
            ConvertFileQueue.Add(new ConvertFile { Plate = plate, Tank = tank, OutputBase = outputBase });
        }

        /// <summary>
        /// A worker: writes the queued plates until the queue is completed and empty.
        /// </summary>
        public static void ExportFileQueue2Queue()
        {
            foreach (var file in ConvertFileQueue.GetConsumingEnumerable())
            {
                WritePlate(file);
                var done = Interlocked.Increment(ref _converted);
                _statusWindow?.ShowProgress(done, _queued, "Exported " + Path.GetFileName(file.OutputBase));
            }
        }

        private static void StartStatusThread()
        {
            var shown = new ManualResetEventSlim();
            _statusThread = new Thread(() =>
            {
                _statusWindow = new FrmExportStatus();
                _statusWindow.Shown += (s, e) => shown.Set();
                Application.Run(_statusWindow);
            }) { IsBackground = true };
            _statusThread.SetApartmentState(ApartmentState.STA);
            _statusThread.Start();
            shown.Wait();
        }

        /// <summary>
        /// Closes the status window, if one is open, and waits for its thread to end.
        /// </summary>
        public static void StopStatusThread()
        {
            if (_statusWindow == null) return;
            _statusWindow.BeginInvoke(new Action(_statusWindow.Close));
            _statusThread.Join();
            _statusWindow = null;
        }

        /// <summary>
        /// "[INSPECTIONS]", then Key=Value lines the importer reads by position.
        /// </summary>
        private static void WriteTankHeader(string fileName, Tank tank)
        {
            File.WriteAllLines(fileName, new[]
            {
                "[INSPECTIONS]",
                "Company=" + tank.Company,
                "Client=" + tank.Client,
                "Location=" + tank.Location,
                "TankID=" + tank.TankId,
                "Date=" + tank.InspectionDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture),
                "EquipmentSerial=" + tank.EquipmentSerial,
                "Operator=" + tank.Operator,
                "NumberOfAnnulars=" + tank.NumberOfAnnulars,
                "AnnularWidth=" + tank.AnnularWidth.ToString(CultureInfo.InvariantCulture),
                "Diameter=" + tank.Diameter.ToString(CultureInfo.InvariantCulture)
            });
        }

        /// <summary>
        /// Writes the .FM3top and .FM3bot files (.FM3Atop and .FM3Abot for an annular plate):
        /// the plate header, then the tracks in order, normal tracks before transverse ones.
        /// </summary>
        private static void WritePlate(ConvertFile file)
        {
            var tracks = file.Plate.Tracks.OrderBy(t => t.Transverse).ThenBy(t => t.Number).ToList();
            var transverse = tracks.Count(t => t.Transverse);
            var rows = tracks.Select(t => t.GetRows()).ToList();
            foreach (var top in new[] { true, false })
            {
                var surface = top ? "Top" : "Bottom";
                var lines = new List<string>(file.Plate.GetExportHeader(tracks.Count - transverse, transverse, surface));
                for (var i = 0; i < tracks.Count; i++)
                {
                    AddTrack(lines, i + 1, tracks[i], rows[i], top, surface, file);
                }
                var extension = (file.Plate is AnnularPlate ? ".FM3A" : ".FM3") + (top ? "top" : "bot");
                File.WriteAllLines(file.OutputBase + extension, lines);
            }
        }

        /// <summary>
        /// A track block: 16 lines the importer reads by position, the reading rows, a closing line
        /// the importer skips, and the marker. Header values stand in the third word (X1 : 0), the
        /// flags in the second; a reading row is the distance, "000" up to FirstChannelColumn,
        /// then the surface's losses.
        /// </summary>
        private static void AddTrack(List<string> lines, int number, Track track, List<float[]> rows, bool top, string surface, ConvertFile file)
        {
            var first = rows.Count > 0 ? Whole(rows[0][0]) : "0";
            var last = rows.Count > 0 ? Whole(rows[rows.Count - 1][0]) : "0";
            lines.AddRange(new[]
            {
                "Current Track : " + number,
                "X1 : " + track.Start.X,
                "Y1 : " + track.Start.Y,
                "X2 : " + track.Finish.X,
                "Y2 : " + track.Finish.Y,
                "Surface : " + surface,
                "Readings : " + rows.Count,
                "Sensors : " + track.NumberOfSensors,
                "FirstChannelColumn : " + FirstChannelColumn,
                "StartDistance : " + first,
                "EndDistance : " + last,
                "ScanWidth : " + file.Tank.ScanWidth,
                "TrackWidth : " + file.Plate.TrackWidth,
                "Transverse: " + track.Transverse,
                "FromDatum: " + track.FromDatum,
                "DataWidth: W:" + file.Tank.ScanWidth + ":O:" + (file.Plate.TrackWidth - file.Tank.ScanWidth) / 2
            });
            var firstLoss = top ? 1 : 1 + track.NumberOfSensors;
            foreach (var row in rows)
            {
                var losses = row.Skip(firstLoss).Take(track.NumberOfSensors).Select(v => ((int) Math.Round(v)).ToString("000", CultureInfo.InvariantCulture));
                lines.Add(Whole(row[0]) + NoReadings + " " + string.Join(" ", losses));
            }
            lines.Add("End Track : " + number);
            lines.Add(TrackDataMarker);
        }

        private static string Whole(float value)
        {
            return ((int) Math.Round(value)).ToString(CultureInfo.InvariantCulture);
        }
    }
}
