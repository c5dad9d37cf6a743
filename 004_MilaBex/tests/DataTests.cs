/*
 * Data type checks that need no window: binary serialization round trips, status bits, wave front
 * merging and blob detection. RoundTrip rewinds the stream before reading it back, since
 * Deserialize would otherwise start at the end of the written bytes.
 */
using System;
using System.Drawing;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using MilaBex.Devices.MFL;
using MilaBex.Devices.PIC32Programmer;
using MilaBex.FileFormats.CalibrationDB;
using MilaBex.SignalProcessing;
using Xunit;

namespace MilaBex.Tests
{
    public class DataTests
    {
        private static T RoundTrip<T>(T value)
        {
            var stream = new MemoryStream();
            new BinaryFormatter().Serialize(stream, value);
            stream.Position = 0;
            return (T)new BinaryFormatter().Deserialize(stream);
        }

        [Fact]
        public void SandboxOutputSurvivesSerialization()
        {
            var output = new SandboxOutput { MinimumDataLength = 64, Success = true, Sandbox = new FilterSandbox(), RunException = new InvalidOperationException("filter failed") };

            SandboxOutput copy = RoundTrip(output);

            Assert.Equal(64, copy.MinimumDataLength);
            Assert.True(copy.Success);
            Assert.NotNull(copy.Sandbox);
            Assert.Equal("filter failed", copy.RunException.Message);
        }

        [Fact]
        public void FailedSandboxOutputDropsTheSandbox()
        {
            // When Success is false, the copy is expected to come back without its sandbox.
            // RunException was never set, so it stays null.
            var output = new SandboxOutput { Success = false, Sandbox = new FilterSandbox() };

            SandboxOutput copy = RoundTrip(output);

            Assert.False(copy.Success);
            Assert.Null(copy.Sandbox);
            Assert.Null(copy.RunException);
        }

        [Fact]
        public void CalibrationTraceSurvivesSerialization()
        {
            var trace = new CalibrationTrace { Thickness = 6.5, Top = new[] { 1, 2 }, CalibrationPeaksList = new[] { new MFLCalibrationPeaks() } };

            CalibrationTrace copy = RoundTrip(trace);

            Assert.Equal(6.5, copy.Thickness);
            Assert.Equal(new[] { 1, 2 }, copy.Top);
            Assert.Single(copy.CalibrationPeaksList);
        }

        [Fact]
        public void EjtagStatusFlagsReadTheirBits()
        {
            // Sets bits 18 and 12 only. The test expects exactly PrACC and EjtagBrk to read true.
            Pic32EjtagStatus.StatusVal = 0x40000 | 0x1000;

            Assert.True(Pic32EjtagStatus.PrACC);
            Assert.True(Pic32EjtagStatus.EjtagBrk);
            Assert.False(Pic32EjtagStatus.ProbEn);
            Assert.False(Pic32EjtagStatus.ProbTrap);
        }

        [Fact]
        public void WaveFrontKeepsTheNewestEdgesAndItsLevels()
        {
            var front = new PointWaveFront();
            // The second pair spans 15 to 20 at level 8 and lies inside the first, which spans 10
            // to 30 at level 5. The newer pair is expected to take over its stretch, so the path
            // steps 0, 5, 8, 5, 0 across 0 to 40.
            front.Add(new PointLR { Pos = 10, L = 0, R = 5 }, new PointLR { Pos = 30, L = 5, R = 0 });
            front.Add(new PointLR { Pos = 15, L = 0, R = 8 }, new PointLR { Pos = 20, L = 8, R = 0 });

            // Max over 12 to 25 reaches the level 8 stretch. Min over 0 to 40 takes in the zero
            // ends.
            Assert.Equal(8, front.Max(12, 25));
            Assert.Equal(0, front.Min(0, 40));
            PointF[] path = front.GetPath(0, 40).PathPoints;
            Assert.Equal(new[] { 0f, 10f, 10f, 15f, 15f, 20f, 20f, 30f, 30f, 40f }, Array.ConvertAll(path, p => p.X));
            Assert.Equal(new[] { 0f, 0f, 5f, 5f, 8f, 8f, 5f, 5f, 0f, 0f }, Array.ConvertAll(path, p => p.Y));
        }

        [Fact]
        public void BlobDetectionFindsEachLightRegion()
        {
            var image = new Bitmap(100, 80);
            using (Graphics g = Graphics.FromImage(image))
            {
                g.Clear(Color.Black);
                g.FillRectangle(Brushes.White, 10, 10, 20, 15);
                g.FillRectangle(Brushes.White, 60, 40, 10, 10);
                // The second square covers x 60 to 69 and y 40 to 49, and the third starts at (70,
                // 50). They meet only diagonally, so they join into one blob from (60, 40) to (75,
                // 55), which is 15 by 15.
                g.FillRectangle(Brushes.White, 70, 50, 5, 5);   // touches the one above at a corner
            }

            Rectangle[] blobs = new BlobDetection_Image().GetRectangles(image);

            // The blobs are in row order of their first pixels: the blob at row 10 comes before
            // the one at row 40.
            Assert.Equal(new[] { new Rectangle(10, 10, 20, 15), new Rectangle(60, 40, 15, 15) }, blobs);
        }
    }
}
