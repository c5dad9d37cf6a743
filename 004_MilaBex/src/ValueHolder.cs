/*
 * Holds a float value paired with integer x and y coordinates.
 */
namespace MilaBex
{
    public struct valueholder
    {
        public float value;
        public int x;
        public int y;
    }
}
