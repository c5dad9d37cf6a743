/*
 * Checks filters that read one named array from a dictionary passed by ref and write their result
 * under another name. The number passed to ApplyFilter splits the columns into that many equal
 * bands, 64 columns each here. The asserts check which bands are processed and which entries are
 * removed. One test covers the texture overload, which renders on the GPU.
 */
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using MilaBex.FileFormats.FMTank;
using MilaBex.SignalProcessing;
using Xunit;

namespace MilaBex.Tests
{
    public class FilterTests
    {
        [Fact]
        public void WindowMinFilterTakesTheMinimumAheadInTheSelectedBands()
        {
            var source = new double[1, 128];
            // The values cycle 100 down to 94 every seven columns: column 4 holds 96, column 5
            // holds 95, column 6 holds 94 and column 7 holds 100 again.
            for (int j = 0; j < 128; j++) source[0, j] = 100 - j % 7;
            var data = new Dictionary<string, double[,]> { ["raw"] = source };

            new WindowMinFilter("raw", "min", 1, 3, true).ApplyFilter(ref data, 2);

            Assert.False(data.ContainsKey("raw"));
            double[,] min = data["min"];
            Assert.Equal(94, min[0, 4]);   // min of 96, 95, 94
            Assert.Equal(94, min[0, 5]);   // min of 95, 94, 100
            // Column 63 ends band 0 and holds 100. If the window ran on into column 64, which
            // holds 99, the result would be 99.
            Assert.Equal(100 - 63 % 7, min[0, 63]);   // the window stops at the band's end
            // Band 1, columns 64 to 127, stays 0, so the output is a new array and not a copy of
            // the input.
            Assert.Equal(0, min[0, 64]);   // band 1 is not selected
        }

        [Fact]
        public void CloneFilterCopiesTheDataSetAtAPositionUnderANewName()
        {
            var first = new double[,] { { 1, 2 } };
            var data = new Dictionary<string, double[,]> { ["first"] = first, ["second"] = new double[1, 1] };
            Type cloneFilter = typeof(IFilter).Assembly.GetType("MilaBex.SignalProcessing.CloneFilter");
            // The instance is built by reflection with (0, "copy", true). Position 0 is expected
            // to pick "first", the entry added first.
            var filter = (IFilter)Activator.CreateInstance(cloneFilter, 0, "copy", true);

            filter.ApplyFilter(ref data, 1);

            Assert.False(data.ContainsKey("first"));
            // The copy is a different reference with equal contents, so it holds its own values.
            Assert.NotSame(first, data["copy"]);
            Assert.Equal(first, data["copy"]);
        }

        private static Thresholding_Morph CalibratedThresholding()
        {
            var filter = new Thresholding_Morph("filtered", "shapes", new[] { 0.8, 0.8, 0.8, 0.8 });
            int[] peaks = { 120, 0, 0, 0, 90, 0, 0, 0 };
            // The same peaks go to all four bands. 0.8 × 90 = 72 is the band-3 threshold named
            // below.
            filter.SetCalibrationPeaks(new ConfigDetails { PeaksList = new[] { peaks, peaks, peaks, peaks } }, new TopBottomSetting());
            return filter;
        }

        [Fact]
        public void ThresholdingFillsTheShapesOfBandsTwoAndThree()
        {
            var input = new double[80, 256];
            for (int y = 20; y < 40; y++)
                for (int x = 128 + 20; x < 128 + 40; x++)
                {
                    input[y, x] = 200;
                    // The bright square covers rows 20 to 39 and columns 148 to 167 in band 2. Its
                    // dim twin sits 64 columns further right, in band 3.
                    input[y, x + 64] = 50;   // in band 3, below the threshold of 72
                }
            var data = new Dictionary<string, double[,]> { ["filtered"] = input };

            CalibratedThresholding().ApplyFilter(ref data, 4);

            double[,] shapes = data["shapes"];
            Assert.Equal(255, shapes[30, 128 + 30]);   // inside the square: filled
            Assert.Equal(255, shapes[20, 128 + 20]);   // its corner
            Assert.Equal(0, shapes[70, 128 + 5]);      // far from it
            Assert.Equal(0, shapes[70, 192 + 30]);     // band 3 is blank
            Assert.Equal(0, shapes[30, 192 + 30]);     // its dim square too
            Assert.Equal(200, input[30, 128 + 30]);    // the input is left alone
        }

        [Fact]
        public void ThresholdingWithoutCalibrationPassesTheInputThrough()
        {
            var input = new double[4, 256];
            var data = new Dictionary<string, double[,]> { ["filtered"] = input };

            // With no calibration peaks, the very same input array is expected under the output
            // name.
            new Thresholding_Morph("filtered", "shapes", new double[4]).ApplyFilter(ref data, 4);

            Assert.Same(input, data["shapes"]);
        }

        [Fact]
        public void ThresholdingGpuPathRendersIntoANewTarget()
        {
            // The GPU path reads its device and content manager from these static fields, so both
            // are set before ApplyFilter.
            FilterSandbox.GraphicsDevice = new GraphicsDevice();
            FilterSandbox.ContentMgr = new ContentManager();
            var source = new Texture2D(FilterSandbox.GraphicsDevice, 256, 8, false, SurfaceFormat.Vector4);
            var data = new Dictionary<string, Texture2D> { ["filtered"] = source };

            CalibratedThresholding().ApplyFilter(ref data);

            Texture2D target = data["shapes"];
            Assert.IsType<RenderTarget2D>(target);
            Assert.Equal(256, target.Width);
            Assert.Equal(8, target.Height);
            // After rendering, the device is expected to have no render target set.
            Assert.Null(FilterSandbox.GraphicsDevice.RenderTarget);
        }
    }
}
