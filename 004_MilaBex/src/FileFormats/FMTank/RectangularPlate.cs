using System.Drawing.Drawing2D;

namespace MilaBex.FileFormats.FMTank
{
    /// <summary>
    /// A floor plate in the rows of the tank, kept in a R&lt;row&gt;-P&lt;plate&gt;.fm3rectangular file.
    /// </summary>
    public class RectangularPlate : Plate
    {
        public int Row;

        /// <summary>
        /// Where the plate's top left corner lies in tank coordinates.
        /// </summary>
        public int DatumX;
        public int DatumY;

        /// <summary>
        /// True when the length runs along the tank X axis; false turns the plate 90 degrees.
        /// </summary>
        public bool Landscape = true;

        /// <summary>
        /// True for raster (back and forth) scans, false for fixed ones.
        /// </summary>
        public bool Raster = true;

        /// <summary>
        /// Unscanned margin along the plate edge.
        /// </summary>
        public int SideOffset = 10;

        public override Matrix GetMatrix()
        {
            var matrix = new Matrix();
            matrix.Translate(DatumX, DatumY);
            if (!Landscape) matrix.Rotate(90);
            return matrix;
        }

        public override bool UseTankDatum()
        {
            return true;
        }

        public override bool IsTransverseSupported()
        {
            return true;
        }

        internal override string[] GetExportHeader(int tracks, int transverseTracks, string surface)
        {
            return new[]
            {
                "Row:" + Row,
                "Plate:" + Number,
                "Length:" + Length,
                "Width:" + Width,
                "TrackWidth:" + TrackWidth,
                "WidthOffset:" + SideOffset,
                "DatumX:" + DatumX,
                "DatumY:" + DatumY,
                "Orientation:" + Landscape,
                "ScanMode:" + (Raster ? 1 : 2),
                "Datum:" + (int) Reference,
                "Tracks:" + tracks,
                "Transverse:" + transverseTracks,
                "Surface:" + surface
            };
        }
    }
}
