/*
 * Holds one reading value together with its track number and a track-level point location.
 */
using System.Drawing;

namespace MilaBex.FileFormats.FMTank
{
    public struct DataReading
    {
        public int Reading;
        public Point TrackLevelLocation;
        public int TrackNumber;
    }
}
