using System.Drawing.Drawing2D;
using System.Globalization;

namespace MilaBex.FileFormats.FMTank
{
    /// <summary>
    /// A plate of the annular ring at the shell, kept in an A&lt;number&gt;.fm3annular file. Length
    /// is measured along the shell and Width inward from it.
    /// </summary>
    public class AnnularPlate : Plate
    {
        /// <summary>
        /// Distance from the tank centre to the plate's outer edge.
        /// </summary>
        public int Radius;
        public int Height;

        /// <summary>
        /// Angle in degrees where the plate starts around the tank centre.
        /// </summary>
        public double Theta;

        public override Matrix GetMatrix()
        {
            // Turned by Theta about the tank centre, with the outer edge (Y 0) at the shell.
            var matrix = new Matrix();
            matrix.Rotate((float) Theta);
            matrix.Translate(0, -Radius);
            return matrix;
        }

        public override bool UseTankDatum()
        {
            return false;
        }

        public override bool IsTransverseSupported()
        {
            return false;
        }

        internal override string[] GetExportHeader(int tracks, int transverseTracks, string surface)
        {
            return new[]
            {
                "Number:" + Number,
                "Length:" + Length,
                "Width:" + Width,
                "Radius:" + Radius,
                "Height:" + Height,
                "Theta:" + Theta.ToString(CultureInfo.InvariantCulture),
                // FloormapVS draws an annular from its bottom left (2) or bottom right (3) corner.
                "StartCorner:" + (Reference == PlateReference.TopRight || Reference == PlateReference.BottomRight ? 3 : 2),
                "Tracks:" + (tracks + transverseTracks),
                "Surface:" + surface
            };
        }
    }
}
