/*
 * Wraps a Track, defaulting to a new empty one; getBatch returns null for any batch number and
 * discards the NumberOfBatches value it reads.
 */
namespace TankConverter.Floormap
{
    public class TrackHelper
    {
        Track track = new Track();
        public TrackHelper() { }

        public TrackHelper(Track t)
        {
            track = t;
        }

        public int[] getBatch(int batch)
        {
            if (batch < 0) return null;
            _ = track.NumberOfBatches;


            return null;

        }
    }
}
