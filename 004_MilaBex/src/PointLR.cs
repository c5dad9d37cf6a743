using System;

namespace MilaBex
{
    /// <summary>
    /// An edge point of a wave front: its position and the levels on its left and right side.
    /// Points sort by position.
    /// </summary>
    public struct PointLR : IComparable<PointLR>
    {
        public float Pos;
        public float L;
        public float R;

        public int CompareTo(PointLR other) => Pos.CompareTo(other.Pos);
    }
}
