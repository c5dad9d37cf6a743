/*
 * Covers Track's two forms of scan data: RawData, a list of uint rows, and Data, a Base64 string
 * of 32-bit floats. It tests the conversions both ways and the XML save-and-load sequence. It also
 * tests the bitmaps drawn from DataArray or read from an image. The local helpers encode floats
 * the way Track is expected to, so Data can be built and checked directly.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using Xunit;

namespace TankConverter.Floormap.Tests
{
    public class TrackTests
    {
        static string FloatsToData(params float[] values)
        {
            // Each float becomes its four bytes in BitConverter's order. The bytes are joined and
            // Base64 encoded.
            return Convert.ToBase64String(values.SelectMany(BitConverter.GetBytes).ToArray());
        }

        static float[] DataToFloats(string data)
        {
            var bytes = Convert.FromBase64String(data);
            // Each float takes four bytes, and a trailing group shorter than four is ignored.
            return Enumerable.Range(0, bytes.Length / 4).Select(i => BitConverter.ToSingle(bytes, i * 4)).ToArray();
        }

        [Fact]
        public void LogicalListBecomesLittleEndianFloatsRowByRow()
        {
            // Only NumberOfSensors values per row reach the stream, so rows {1,2,3} and {4,5,6}
            // give 1, 2, 4, 5. DataArray is indexed [row, sensor], so [1, 0] is 4.
            var track = new Track { NumberOfSensors = 2 };
            track.AddDataRow(new uint[] { 1, 2, 3 });
            track.AddDataRow(new uint[] { 4, 5, 6 });

            track.ConvertLogicalListToStream();

            Assert.Equal(new[] { 1f, 2f, 4f, 5f }, DataToFloats(track.Data));
            Assert.Equal(4f, track.DataArray[1, 0]);
        }

        [Fact]
        public void ARowShorterThanTheSensorCountThrows()
        {
            var track = new Track { NumberOfSensors = 3 };
            track.AddDataRow(new uint[] { 1, 2 });

            Assert.Throws<IndexOutOfRangeException>(() => track.ConvertLogicalListToStream());
        }

        [Fact]
        public void DataStreamBecomesRowsTruncatingFractionsAndDroppingAPartRow()
        {
            // Five floats with two sensors make two full rows, and the fifth value is dropped.
            // Fractions are cut toward zero: 1.9 becomes 1 and 4.5 becomes 4.
            var track = new Track { NumberOfSensors = 2, Data = FloatsToData(1.9f, 2f, 3f, 4.5f, 5f) };

            track.ConvertDataStreamIntoLogicalList();

            Assert.Equal(2, track.RawData.Count);
            Assert.Equal(new uint[] { 1, 2 }, track.GetDataRow(0));
            Assert.Equal(new uint[] { 3, 4 }, track.GetDataRow(1));
        }

        [Fact]
        public void DataStreamWithNoSensorsThrows()
        {
            var track = new Track { Data = FloatsToData(1f) };

            // With NumberOfSensors left at its default of 0, the conversion throws instead of
            // returning no rows.
            Assert.Throws<DivideByZeroException>(() => track.ConvertDataStreamIntoLogicalList());
        }

        [Fact]
        public void XmlRoundTripRebuildsRowsAndTakesXYFromScanArea()
        {
            var track = new Track { NumberOfSensors = 2, ScanArea = new Rectangle(5, 6, 70, 80), Start = new Point(1, 2) };
            track.AddDataRow(new uint[] { 10, 20 });
            track.AddDataRow(new uint[] { 30, 40 });
            var file = Path.GetTempFileName();

            // PrepareDataForSave fills Data from the rows before saving.
            // FinishLoadupInitialisation rebuilds the rows from Data after loading.
            track.PrepareDataForSave();
            XmlSerializerHelper.SaveToXml(track, file);
            var loaded = XmlSerializerHelper.LoadFromXml<Track>(file);
            loaded.FinishLoadupInitialisation();

            Assert.Equal("Scan", System.Xml.Linq.XDocument.Load(file).Root.Name.LocalName);
            // X and Y were never set; they are expected to come back as ScanArea's left and top, 5
            // and 6.
            Assert.Equal(new[] { 5, 6 }, new[] { loaded.X, loaded.Y });
            Assert.Equal(track.ScanArea, loaded.ScanArea);
            Assert.Equal(new Point(1, 2), loaded.Start);
            Assert.Equal(new uint[] { 30, 40 }, loaded.GetDataRow(1));
            File.Delete(file);
        }

        [Fact]
        public void FinishLoadupWithoutDataLeavesRowsEmpty()
        {
            var track = new Track();

            track.FinishLoadupInitialisation();

            Assert.Empty(track.RawData);
        }

        [Fact]
        public void GreyscaleBitmapReadsDataAsColumnRowAndMaps1024ToWhite()
        {
            // Here DataArray is indexed [column, row], so [1, 2] is pixel (1, 2). A value v is
            // expected as grey v × 255 / 1024, cut to an integer: 1024 gives white, 512 gives 127
            // and 0 gives black.
            var track = new Track { Width = 2, Length = 3, DataArray = new float[2, 3] };
            track.DataArray[1, 2] = 1024;
            track.DataArray[1, 0] = 512;

            var bm = track.GetGreyscaleBitmapFromScan();

            Assert.Equal(new Size(2, 3), bm.Size);
            Assert.Equal(Color.FromArgb(255, 255, 255).ToArgb(), bm.GetPixel(1, 2).ToArgb());
            Assert.Equal(Color.FromArgb(127, 127, 127).ToArgb(), bm.GetPixel(1, 0).ToArgb());
            Assert.Equal(Color.Black.ToArgb(), bm.GetPixel(0, 0).ToArgb());
        }

        [Fact]
        public void RgbBitmapTakesRedGreenBlueFromTheFirstThreeBatches()
        {
            var track = new Track { NumberOfSensors = 6, NumberOfBatches = 3, DataArray = new float[,] { { 512, 0, 1024, 512, 256, 512 } } };

            var bm = track.GetRGBBitmapFromScan();

            // The expected width of 2 equals 6 sensors over 3 batches.
            Assert.Equal(new Size(2, 1), bm.Size);
            Assert.Equal(Color.FromArgb(255, 0, 127).ToArgb(), bm.GetPixel(0, 0).ToArgb());
            Assert.Equal(Color.FromArgb(0, 255, 255).ToArgb(), bm.GetPixel(1, 0).ToArgb());
        }

        [Fact]
        public void RgbBitmapThrowsForAValueBeyond1024()
        {
            var track = new Track { NumberOfSensors = 3, NumberOfBatches = 3, DataArray = new float[,] { { 1100, 512, 512 } } };

            // 1100 is past 1024, and an ArgumentException is expected rather than a clamped
            // colour.
            Assert.Throws<ArgumentException>(() => track.GetRGBBitmapFromScan());
        }

        static string SaveBitmap()
        {
            var file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".png");
            using (var bm = new Bitmap(2, 1))
            {
                bm.SetPixel(0, 0, Color.FromArgb(10, 20, 30));
                bm.SetPixel(1, 0, Color.FromArgb(40, 50, 60));
                bm.Save(file, ImageFormat.Png);
            }
            return file;
        }

        [Fact]
        public void GenerateFromBitmapFillsRowsWithOffsetColourBlocks()
        {
            var track = new Track { NumberOfSensors = 6 };
            var file = SaveBitmap();

            track.GenerateFromBitmap(file);
            File.Delete(file);

            Assert.Single(track.RawData);
            // The pixels' channels go into one block per colour, red first, with 256 added to each
            // value. Red gives 10 + 256 = 266 and 40 + 256 = 296, green gives 276 and 306, and
            // blue gives 286 and 316. Data holds the same values as floats.
            Assert.Equal(new uint[] { 266, 296, 276, 306, 286, 316 }, track.GetDataRow(0));
            Assert.Equal(new[] { 266f, 296f, 276f, 306f, 286f, 316f }, DataToFloats(track.Data));
        }

        [Fact]
        public void GenerateFromBitmapNeedsThreeSensorsPerPixel()
        {
            var track = new Track { NumberOfSensors = 5 };
            var file = SaveBitmap();

            // Five sensors are one short of the six this two-pixel image needs at three per pixel.
            Assert.Throws<IndexOutOfRangeException>(() => track.GenerateFromBitmap(file));
            File.Delete(file);
        }
    }
}
