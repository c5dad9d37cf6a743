using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;

namespace MilaBex.SignalProcessing
{
    /// <summary>
    /// Finds the blobs of an image drawn light on black, such as defects painted white on a black
    /// plate drawing: every pixel that is not black belongs to a blob, and pixels touching at a side
    /// or corner belong to the same blob.
    /// </summary>
    public class BlobDetection_Image
    {
        /// <summary>
        /// The bounding rectangles of the blobs, in pixels, ordered by their first pixel in row
        /// order (top to bottom, then left to right).
        /// </summary>
        public Rectangle[] GetRectangles(Bitmap image)
        {
            int width = image.Width, height = image.Height;
            int[] argb = new int[width * height];
            BitmapData bd = image.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);
            for (int y = 0; y < height; y++)
                Marshal.Copy(bd.Scan0 + y * bd.Stride, argb, y * width, width);
            image.UnlockBits(bd);

            // Alpha is ignored: a pixel is background when its red, green and blue are all zero.
            bool[] seen = new bool[argb.Length];
            var rectangles = new List<Rectangle>();
            var stack = new Stack<int>();
            for (int start = 0; start < argb.Length; start++)
            {
                if (seen[start] || (argb[start] & 0xFFFFFF) == 0) continue;
                int minX = width, minY = height, maxX = 0, maxY = 0;
                seen[start] = true;
                stack.Push(start);
                while (stack.Count > 0)
                {
                    int i = stack.Pop(), x = i % width, y = i / width;
                    minX = Math.Min(minX, x); maxX = Math.Max(maxX, x);
                    minY = Math.Min(minY, y); maxY = Math.Max(maxY, y);
                    for (int ny = Math.Max(0, y - 1); ny <= Math.Min(height - 1, y + 1); ny++)
                        for (int nx = Math.Max(0, x - 1); nx <= Math.Min(width - 1, x + 1); nx++)
                        {
                            int n = ny * width + nx;
                            if (seen[n] || (argb[n] & 0xFFFFFF) == 0) continue;
                            seen[n] = true;
                            stack.Push(n);
                        }
                }
                rectangles.Add(Rectangle.FromLTRB(minX, minY, maxX + 1, maxY + 1));
            }
            return rectangles.ToArray();
        }
    }
}
