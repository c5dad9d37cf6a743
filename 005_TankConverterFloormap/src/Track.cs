/*
 * Holds one scan track's settings and its sensor readings in three forms. RawData is a list of
 * uint rows used while scanning. DataArray is a grid of floats, one row per reading and one column
 * per sensor. Data is a Base64 string of the grid's 32-bit floats and is what goes to XML.
 * PrepareDataForSave turns RawData into Data before saving, and FinishLoadupInitialisation turns
 * Data back into DataArray and RawData after loading. NumberOfSensors sets the row width for every
 * conversion, so it must be set before any of them.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Xml.Serialization;

namespace TankConverter.Floormap
{
    [Serializable]
    [XmlRoot("Scan")]
    public class Track
    {
        [XmlIgnore] public float[,] DataArray;

        /// <summary>
        /// XmlSerializer runs this too, so a loaded track starts with an empty RawData until
        /// FinishLoadupInitialisation fills it.
        /// </summary>
        public Track()
        {
            RawData = new List<uint[]>();
            UnScanned = true;
        }

        [XmlElement("MeasurementIncrement")]
        public int MeasurementIncrement { get; set; }

        [XmlElement("TrackNumber")]
        public int ScanNumber { get; set; }

        [XmlElement("NumberOfSensors")]
        public int NumberOfSensors { get; set; }

        [XmlElement("NumberOfBatches")]
        public int NumberOfBatches { get; set; }

        [XmlElement("Start")]
        public Point Start { get; set; }

        [XmlElement("Finish")]
        public Point Finish { get; set; }

        [XmlElement("X")]
        public int X { get; set; }

        [XmlElement("Y")]
        public int Y { get; set; }

        [XmlElement("CalVal20")]
        public int Calibration20 { get; set; }

        [XmlElement("CalVal40")]
        public int Calibration40 { get; set; }

        [XmlElement("CalVal60")]
        public int Calibration60 { get; set; }

        [XmlElement("CalVal80")]
        public int Calibration80 { get; set; }

        [XmlElement("TimeOfDay")]
        public DateTime TimeOfDay { get; set; }

        [XmlElement("Transverse")]
        public bool Transverse { get; set; }

        [XmlElement("FromDatum")]
        public int FromDatum { get; set; }

        [XmlIgnore]
        public bool Deleted { get; set; }

        [XmlElement("TrackLength")]
        public int Length { get; set; }

        [XmlElement("TrackWidth")]
        public int Width { get; set; }

        [XmlElement("DefaultScanArea")]
        public Rectangle DefaultScanArea { get; set; }

        [XmlElement("ScanArea")]
        public Rectangle ScanArea { get; set; }

        [XmlElement("UnScanned")]
        public bool UnScanned { get; set; }

        [XmlElement("ScanTextureLocation")]
        public string ScanTextureLocation { get; set; }

        [XmlIgnore]
        public List<uint[]> RawData { get; set; }

        [XmlElement("Data")]
        public string Data { get; set; }

        public void FinishLoadupInitialisation()
        {
            // A track saved without data keeps an empty RawData.
            if (Data != null) ConvertDataStreamIntoLogicalList();
        }

        /// <summary>
        /// Appends rather than replaces, so calling it twice on the same Data doubles RawData. Each
        /// float is cast to uint, which drops any fraction: 511.7 becomes 511.
        /// </summary>
        public void ConvertDataStreamIntoLogicalList()
        {
            StringToArray();
            for (var i = 0; i < DataArray.GetLength(0); i++)
            {
                var inputRow = new uint[DataArray.GetLength(1)];
                for (var j = 0; j < DataArray.GetLength(1); j++)
                {
                    inputRow[j] = (uint)DataArray[i, j];
                }
                RawData.Add(inputRow);
            }
        }

        public void ConvertLogicalListToStream()
        {
            // Each RawData row needs at least NumberOfSensors values, or this throws
            // IndexOutOfRangeException; any extra values are dropped.
            DataArray = new float[RawData.Count, NumberOfSensors];
            for (var i = 0; i < RawData.Count; i++)
            {
                for (var j = 0; j < NumberOfSensors; j++)
                {
                    DataArray[i, j] = RawData[i][j];
                }
            }
            ArrayToString();
        }


        public void AddDataRow(uint[] scannedRow)
        {
            RawData.Add(scannedRow);
        }

        /// <summary>
        /// True only for an index inside RawData whose row is non-null. An out-of-range or negative
        /// index throws inside the try and is reported as false.
        /// </summary>
        public bool TrackExists(int index)
        {
            try
            {
                if ((RawData[index] != null))
                    return true;
            }
            catch
            {
                return false;
            }
            return false;
        }

        public void UpdateDataRow(uint[] scannedRow, int index)
        {
            RawData[index] = scannedRow;
        }

        public uint[] GetDataRow(int index)
        {
            return RawData[index];
        }

        public void ConvertTo2DSingles()
        {
            StringToArray();
        }

        public void ConvertToString()
        {
            ArrayToString();
        }

        private void StringToArray()
        {
            // The bytes are read back as consecutive 32-bit floats in the machine's byte order,
            // the same way ArrayToString wrote them.
            var incomingScanBytes = Convert.FromBase64String(Data);

            var incomingScanData = new float[incomingScanBytes.Length / 4];
            ConvertByteArrayToSingleArray(incomingScanBytes, incomingScanData);

            // Integer division drops a partial last row: with NumberOfSensors 3 and 7 floats,
            // rowCount is 2 and the seventh float goes unused. If NumberOfSensors is 0, this
            // throws DivideByZeroException.
            var rowCount = incomingScanData.Length / NumberOfSensors;

            DataArray = new float[rowCount, NumberOfSensors];
            var dataIndex = 0;
            for (var i = 0; i < rowCount; i++)
            {
                for (var j = 0; j < NumberOfSensors; j++)
                {
                    DataArray[i, j] = incomingScanData[dataIndex];
                    dataIndex++;
                }
            }
        }

        private void ArrayToString()
        {
            Data = string.Empty;

            // Row-major layout with four bytes per value: value [i, j] starts at byte 4 * (i *
            // columns + j). With 3 columns, [1, 2] fills bytes 20 to 23.
            var singleByteData = new byte[DataArray.GetLength(0) * DataArray.GetLength(1) * 4];
            for (var i = 0; i < DataArray.GetLength(0); i++)
            {
                for (var j = 0; j < DataArray.GetLength(1); j++)
                {
                    var floatBytes = BitConverter.GetBytes(DataArray[i, j]);
                    singleByteData[4 * i * DataArray.GetLength(1) + (4 * j)] = floatBytes[0];
                    singleByteData[4 * i * DataArray.GetLength(1) + (4 * j) + 1] = floatBytes[1];
                    singleByteData[4 * i * DataArray.GetLength(1) + (4 * j) + 2] = floatBytes[2];
                    singleByteData[4 * i * DataArray.GetLength(1) + (4 * j) + 3] = floatBytes[3];
                }
            }

            Data = Convert.ToBase64String(singleByteData);
        }

        private void ConvertByteArrayToSingleArray(byte[] byteArray, float[] singleArray)
        {
            for (var i = 0; i < byteArray.Length / 4; i++)
            {
                singleArray[i] = BitConverter.ToSingle(byteArray, i * 4);
            }
        }


        public Bitmap GetGreyscaleBitmapFromScan()
        {
            // Pixel (j, i) reads DataArray[j, i], so the grid's first dimension must span Width
            // and its second must span Length.
            var bm = new Bitmap(Width, Length);
            for (var i = 0; i < Length; i++)
            {
                for (var j = 0; j < Width; j++)
                {
                    // Maps 0..1024 onto 0..255, so 512 gives 127. A value outside that range makes
                    // Color.FromArgb throw ArgumentException.
                    var grey = (int)(DataArray[j, i] / 1024f * 255f);
                    bm.SetPixel(j, i, Color.FromArgb(grey, grey, grey));
                }
            }
            return bm;
        }

        public void PrepareDataForSave()
        {
            // RawData must be current here, since Data is rebuilt from it.
            ConvertLogicalListToStream();
            X = ScanArea.X;
            Y = ScanArea.Y;
        }

        public void GenerateFromBitmap(string file)
        {
            var bm = (Bitmap)Image.FromFile(file);
            Console.Out.WriteLine(bm.Width + "x" + bm.Height);
            // NumberOfSensors must be at least three times the image width to hold the three
            // channel blocks.
            DataArray = new float[bm.Height, NumberOfSensors];
            for (var i = 0; i < bm.Height; i++)
            {
                for (var j = 0; j < bm.Width; j++)
                {
                    // Red fills columns 0..w-1, green w..2w-1 and blue 2w..3w-1, each offset by
                    // 256, so a channel value of 0 stores 256 and 255 stores 511.
                    DataArray[i, j] = bm.GetPixel(j, i).R + 256;
                    DataArray[i, j + bm.Width] = bm.GetPixel(j, i).G + 256;
                    DataArray[i, j + (2 * bm.Width)] = bm.GetPixel(j, i).B + 256;
                }
            }
            // The round trip through Data rebuilds DataArray and appends the same rows to RawData.
            ArrayToString();
            ConvertDataStreamIntoLogicalList();
        }

        public Bitmap GetRGBBitmapFromScan()
        {
            // Red, green and blue are read from the first three blocks of NumberOfSensors /
            // NumberOfBatches columns each, so NumberOfBatches 3 matches the layout
            // GenerateFromBitmap writes.
            var bm = new Bitmap(NumberOfSensors / NumberOfBatches, DataArray.GetLength(0));
            for (var i = 0; i < DataArray.GetLength(0); i++)
            {
                for (var j = 0; j < DataArray.GetLength(1) / NumberOfBatches; j++)
                {
                    // Brightness falls with distance from 512: 512 gives 255, 768 gives 127, and 0
                    // or 1024 give 0. Values beyond that range turn negative, and Color.FromArgb
                    // then throws.
                    var r = (int)((1 - (Math.Abs(DataArray[i, j] - 512) / 512)) * 255);
                    var g = (int)((1 - (Math.Abs(DataArray[i, j + (DataArray.GetLength(1) / NumberOfBatches)] - 512) / 512)) * 255);
                    var b = (int)((1 - (Math.Abs(DataArray[i, j + (2 * DataArray.GetLength(1) / NumberOfBatches)] - 512) / 512)) * 255);
                    var color = Color.FromArgb(r, g, b);
                    bm.SetPixel(j, i, color);
                }
            }

            return bm;
        }
    }
}
