using System.Drawing;

namespace MilaBex
{
    public static class PointExtensions
    {
        /// <summary>
        /// The point moved by the offset, e.g. (5, 7) plus (-2, -3) is (3, 4).
        /// </summary>
        public static Point Add(this Point point, Point offset)
        {
            return new Point(point.X + offset.X, point.Y + offset.Y);
        }
    }
}
