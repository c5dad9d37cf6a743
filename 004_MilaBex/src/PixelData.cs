/*
 * Holds one pixel's color as three bytes, declared in blue, green, red order.
 */
using System.Diagnostics.CodeAnalysis;


namespace MilaBex
{
    [SuppressMessage("ReSharper", "InconsistentNaming")]
    public struct PixelData
    {
        public byte blue;
        public byte green;
        public byte red;
    }
}
