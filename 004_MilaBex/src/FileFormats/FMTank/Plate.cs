using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Xml.Serialization;

namespace MilaBex.FileFormats.FMTank
{
    /// <summary>
    /// A scanned floor plate of an inspection, kept as XML in its own .fm3rectangular or
    /// .fm3annular file. Lengths are in mm. In plate coordinates X runs along the plate length and
    /// Y across its width, from the top left corner.
    /// </summary>
    public abstract class Plate : IPlate
    {
        /// <summary>
        /// The plate corner the scan distances are measured from. The numbers are the datum codes
        /// the exported rectangular plate files carry (1 top left, 2 top right, 3 bottom right, 4 bottom left).
        /// </summary>
        public enum PlateReference
        {
            TopLeft = 1,
            TopRight,
            BottomRight,
            BottomLeft
        }

        public int Number;
        public int Length;
        public int Width;

        /// <summary>
        /// Width one track covers. It sets how many tracks the plate needs.
        /// </summary>
        public int TrackWidth = 300;

        public PlateReference Reference = PlateReference.TopLeft;

        public List<Track> Tracks = new List<Track>();

        /// <summary>
        /// The file the plate was loaded from. Single-plate exports are named after it.
        /// </summary>
        [XmlIgnore] public string FileName;

        public abstract Matrix GetMatrix();

        public abstract bool UseTankDatum();

        public abstract bool IsTransverseSupported();

        /// <summary>
        /// The outline in plate coordinates.
        /// </summary>
        public GraphicsPath GetNormalPath()
        {
            var path = new GraphicsPath();
            path.AddRectangle(new RectangleF(0, 0, Length, Width));
            return path;
        }

        /// <summary>
        /// The outline in tank coordinates.
        /// </summary>
        public GraphicsPath GetPath()
        {
            var path = GetNormalPath();
            path.Transform(GetMatrix());
            return path;
        }

        /// <summary>
        /// Tracks lie side by side from the reference edge; the last one is pulled back to lie
        /// within the plate. Example: width 700, track width 300 gives 0, 300 and 400.
        /// </summary>
        public float GetTrackY(int trackNumber)
        {
            return Math.Max(0, Math.Min((trackNumber - 1) * TrackWidth, Width - TrackWidth));
        }

        public int GetTracksRequired()
        {
            return (Width + TrackWidth - 1) / TrackWidth;
        }

        /// <summary>
        /// The reference corner in tank coordinates.
        /// </summary>
        public Point GetReferencePoint()
        {
            var corner = new[]
            {
                new PointF(Reference == PlateReference.TopLeft || Reference == PlateReference.BottomLeft ? 0 : Length,
                    Reference == PlateReference.TopLeft || Reference == PlateReference.TopRight ? 0 : Width)
            };
            GetMatrix().TransformPoints(corner);
            return Point.Round(corner[0]);
        }

        public bool IsReferenceSupported(PlateReference Reference)
        {
            return Enum.IsDefined(typeof(PlateReference), Reference);
        }

        public PointF GetMinTransversePos()
        {
            return IsTransverseSupported() ? new PointF(0, 0) : PointF.Empty;
        }

        public PointF GetMaxTransversePos()
        {
            return IsTransverseSupported() ? new PointF(Length - TrackWidth, Width) : PointF.Empty;
        }

        /// <summary>
        /// The "Key:Value" header lines of an exported plate file, in the order the importer reads
        /// them by position.
        /// </summary>
        internal abstract string[] GetExportHeader(int tracks, int transverseTracks, string surface);
    }
}
