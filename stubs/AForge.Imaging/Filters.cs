// Stand-in for AForge.Imaging.Filters (not served by the registries here): only the filters and
// members MilaBex calls, each doing its image work on the pixel buffer.
using System;
using System.Collections.Generic;
using System.Drawing;

namespace AForge.Imaging.Filters
{
    /// <summary>
    /// Flips the image: mirrorX reverses the rows (top and bottom swap), mirrorY reverses the
    /// columns (left and right swap).
    /// </summary>
    public class Mirror : ImageFilter
    {
        private readonly bool mirrorX, mirrorY;

        public Mirror(bool mirrorX, bool mirrorY)
        {
            this.mirrorX = mirrorX;
            this.mirrorY = mirrorY;
        }

        internal override Pixels Process(Pixels s)
        {
            var d = new Pixels(s.Width, s.Height, s.Channels);
            for (int y = 0; y < s.Height; y++)
                for (int x = 0; x < s.Width; x++)
                {
                    int sx = mirrorY ? s.Width - 1 - x : x, sy = mirrorX ? s.Height - 1 - y : y;
                    Buffer.BlockCopy(s.Data, (sy * s.Width + sx) * s.Channels, d.Data, (y * s.Width + x) * s.Channels, s.Channels);
                }
            return d;
        }
    }

    /// <summary>
    /// Colour to 8bpp gray: each pixel is cr*R + cg*G + cb*B.
    /// </summary>
    public class Grayscale : ImageFilter
    {
        private readonly double cr, cg, cb;

        public Grayscale(double cr, double cg, double cb)
        {
            this.cr = cr;
            this.cg = cg;
            this.cb = cb;
        }

        internal override Pixels Process(Pixels s)
        {
            if (s.Channels < 3) throw new ArgumentException("Grayscale needs a colour image.");
            var d = new Pixels(s.Width, s.Height, 1);
            for (int i = 0; i < d.Data.Length; i++)
            {
                int o = i * s.Channels;
                d.Data[i] = (byte)Math.Min(255, cr * s.Data[o + 2] + cg * s.Data[o + 1] + cb * s.Data[o]);
            }
            return d;
        }
    }

    /// <summary>
    /// Copies one channel (0 blue, 1 green, 2 red, 3 alpha) of a colour image into an 8bpp image.
    /// </summary>
    public class ExtractChannel : ImageFilter
    {
        private readonly short channel;

        public ExtractChannel(short channel)
        {
            this.channel = channel;
        }

        internal override Pixels Process(Pixels s)
        {
            if (channel >= s.Channels) throw new ArgumentException("The image has no channel " + channel);
            var d = new Pixels(s.Width, s.Height, 1);
            for (int i = 0; i < d.Data.Length; i++)
                d.Data[i] = s.Data[i * s.Channels + channel];
            return d;
        }
    }

    /// <summary>
    /// Gray pixels at or above the threshold become 255, the rest 0.
    /// </summary>
    public class Threshold : ImageFilter
    {
        private readonly int threshold;

        public Threshold(int threshold)
        {
            this.threshold = threshold;
        }

        internal override Pixels Process(Pixels s)
        {
            s.RequireGray();
            var d = new Pixels(s.Width, s.Height, 1);
            for (int i = 0; i < d.Data.Length; i++)
                d.Data[i] = (byte)(s.Data[i] >= threshold ? 255 : 0);
            return d;
        }
    }

    /// <summary>
    /// Each colour channel becomes 255 minus its value; alpha is kept.
    /// </summary>
    public class Invert : ImageFilter
    {
        internal override Pixels Process(Pixels s)
        {
            var d = new Pixels(s.Width, s.Height, s.Channels);
            for (int i = 0; i < d.Data.Length; i++)
                d.Data[i] = s.Channels == 4 && i % 4 == 3 ? s.Data[i] : (byte)(255 - s.Data[i]);
            return d;
        }
    }

    /// <summary>
    /// Gray dilation: each pixel takes the largest value of its 3x3 neighbourhood.
    /// </summary>
    public class Dilatation : ImageFilter
    {
        internal override Pixels Process(Pixels s) => Morphology(s, true);

        /// <summary>
        /// 3x3 maximum (dilate) or minimum (erode) per channel; the border uses the pixels inside.
        /// </summary>
        internal static Pixels Morphology(Pixels s, bool dilate)
        {
            var d = new Pixels(s.Width, s.Height, s.Channels);
            for (int y = 0; y < s.Height; y++)
                for (int x = 0; x < s.Width; x++)
                    for (int c = 0; c < s.Channels; c++)
                    {
                        int v = dilate ? 0 : 255;
                        for (int ny = Math.Max(0, y - 1); ny <= Math.Min(s.Height - 1, y + 1); ny++)
                            for (int nx = Math.Max(0, x - 1); nx <= Math.Min(s.Width - 1, x + 1); nx++)
                            {
                                int n = s.Data[(ny * s.Width + nx) * s.Channels + c];
                                v = dilate ? Math.Max(v, n) : Math.Min(v, n);
                            }
                        d.Data[(y * s.Width + x) * s.Channels + c] = (byte)v;
                    }
            return d;
        }
    }

    /// <summary>
    /// Morphological closing: 3x3 dilation followed by 3x3 erosion, which closes small gaps.
    /// </summary>
    public class Closing : ImageFilter
    {
        internal override Pixels Process(Pixels s) => Dilatation.Morphology(Dilatation.Morphology(s, true), false);
    }

    /// <summary>
    /// Clears the 8-connected blobs of a gray image that are too small. Coupled: a blob goes when
    /// its width and its height are both under the minimum; otherwise when either is.
    /// </summary>
    public class BlobsFiltering : ImageFilter
    {
        public bool CoupledSizeFiltering { get; set; }
        public int MinWidth { get; set; } = 1;
        public int MinHeight { get; set; } = 1;

        internal override Pixels Process(Pixels s)
        {
            s.RequireGray();
            int[] labels = s.Label(true, true, out List<Rectangle> boxes);
            var d = new Pixels(s.Width, s.Height, 1);
            for (int i = 0; i < labels.Length; i++)
            {
                if (labels[i] == 0) continue;
                Rectangle r = boxes[labels[i] - 1];
                bool narrow = r.Width < MinWidth, low = r.Height < MinHeight;
                if (!(CoupledSizeFiltering ? narrow && low : narrow || low)) d.Data[i] = s.Data[i];
            }
            return d;
        }
    }

    /// <summary>
    /// Fills with 255 the holes of a gray image: 4-connected zero regions not touching the border.
    /// Coupled: a hole is filled when its width and height are both within the maximum; otherwise
    /// when either is.
    /// </summary>
    public class FillHoles : ImageFilter
    {
        public int MaxHoleWidth { get; set; } = int.MaxValue;
        public int MaxHoleHeight { get; set; } = int.MaxValue;
        public bool CoupledSizeFiltering { get; set; } = true;

        internal override Pixels Process(Pixels s)
        {
            s.RequireGray();
            int[] labels = s.Label(false, false, out List<Rectangle> boxes);
            var d = new Pixels(s.Width, s.Height, 1);
            Buffer.BlockCopy(s.Data, 0, d.Data, 0, s.Data.Length);
            for (int i = 0; i < labels.Length; i++)
            {
                if (labels[i] == 0) continue;
                Rectangle r = boxes[labels[i] - 1];
                if (r.Left == 0 || r.Top == 0 || r.Right == s.Width || r.Bottom == s.Height) continue;
                bool fitsW = r.Width <= MaxHoleWidth, fitsH = r.Height <= MaxHoleHeight;
                if (CoupledSizeFiltering ? fitsW && fitsH : fitsW || fitsH) d.Data[i] = 255;
            }
            return d;
        }
    }

    /// <summary>
    /// Canny edges of a gray image: 3x3 Gaussian smoothing, Sobel gradients, thinning to the local
    /// maxima along the gradient, then hysteresis. Edges at or above the high threshold are kept,
    /// with those above the low threshold that connect to them. Edges are 255, the rest 0.
    /// </summary>
    public class CannyEdgeDetector : ImageFilter
    {
        private readonly byte low, high;

        public CannyEdgeDetector(byte lowThreshold, byte highThreshold)
        {
            low = lowThreshold;
            high = highThreshold;
        }

        internal override Pixels Process(Pixels s)
        {
            s.RequireGray();
            int w = s.Width, h = s.Height;
            Func<int, int, double> at = (x, y) => s.Data[Math.Min(h - 1, Math.Max(0, y)) * w + Math.Min(w - 1, Math.Max(0, x))];
            var blur = new double[w * h];
            for (int y = 0; y < h; y++)
                for (int x = 0; x < w; x++)
                {
                    double sum = 0;
                    for (int dy = -1; dy <= 1; dy++)
                        for (int dx = -1; dx <= 1; dx++)
                            sum += at(x + dx, y + dy) * (2 - Math.Abs(dx)) * (2 - Math.Abs(dy));
                    blur[y * w + x] = sum / 16;
                }
            Func<int, int, double> b = (x, y) => blur[Math.Min(h - 1, Math.Max(0, y)) * w + Math.Min(w - 1, Math.Max(0, x))];
            var mag = new double[w * h];
            var dir = new int[w * h];
            for (int y = 0; y < h; y++)
                for (int x = 0; x < w; x++)
                {
                    double gx = b(x + 1, y - 1) + 2 * b(x + 1, y) + b(x + 1, y + 1) - b(x - 1, y - 1) - 2 * b(x - 1, y) - b(x - 1, y + 1);
                    double gy = b(x - 1, y + 1) + 2 * b(x, y + 1) + b(x + 1, y + 1) - b(x - 1, y - 1) - 2 * b(x, y - 1) - b(x + 1, y - 1);
                    mag[y * w + x] = Math.Sqrt(gx * gx + gy * gy);
                    // Direction in four bins: 0 horizontal, 1 diagonal /, 2 vertical, 3 diagonal \.
                    double angle = (Math.Atan2(gy, gx) * 180 / Math.PI + 180) % 180;
                    dir[y * w + x] = (int)((angle + 22.5) / 45) % 4;
                }
            int[][] step = { new[] { 1, 0 }, new[] { 1, 1 }, new[] { 0, 1 }, new[] { -1, 1 } };
            var d = new Pixels(w, h, 1);
            var strong = new Stack<int>();
            var thin = new double[w * h];
            for (int y = 0; y < h; y++)
                for (int x = 0; x < w; x++)
                {
                    int i = y * w + x, sx = step[dir[i]][0], sy = step[dir[i]][1];
                    double m = mag[i];
                    Func<int, int, double> nm = (nx, ny) => nx < 0 || ny < 0 || nx >= w || ny >= h ? 0 : mag[ny * w + nx];
                    if (m <= 0 || m < nm(x + sx, y + sy) || m < nm(x - sx, y - sy)) continue;
                    thin[i] = m;
                    if (m >= high) { d.Data[i] = 255; strong.Push(i); }
                }
            while (strong.Count > 0)
            {
                int i = strong.Pop(), x = i % w, y = i / w;
                for (int ny = Math.Max(0, y - 1); ny <= Math.Min(h - 1, y + 1); ny++)
                    for (int nx = Math.Max(0, x - 1); nx <= Math.Min(w - 1, x + 1); nx++)
                    {
                        int n = ny * w + nx;
                        if (d.Data[n] != 0 || thin[n] <= 0 || thin[n] < low) continue;
                        d.Data[n] = 255;
                        strong.Push(n);
                    }
            }
            return d;
        }
    }

    /// <summary>
    /// The settings of a bilateral smoothing filter; MilaBex only stores and copies them.
    /// </summary>
    public class BilateralSmoothing
    {
        public double ColorFactor { get; set; } = 50;
        public double ColorPower { get; set; } = 2;
        public bool EnableParallelProcessing { get; set; }
        public int KernelSize { get; set; } = 9;
        public bool LimitKernelSize { get; set; } = true;
        public double SpatialFactor { get; set; } = 10;
        public double SpatialPower { get; set; } = 2;
    }
}
