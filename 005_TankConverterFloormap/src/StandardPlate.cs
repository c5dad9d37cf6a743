/*
 * A Plate with a length, a width and a landscape flag. CreatePlate fills position, datum and scan
 * settings in one call, sets both Number and Column from its number argument, and takes DatumX and
 * DatumY from the top-left point.
 */
using System;
using System.Drawing;
using System.Xml.Serialization;

namespace TankConverter.Floormap
{
    [Serializable]
    public class StandardPlate : Plate
    {
        [XmlElement("Length")] public int Length { get; set; }

        [XmlElement("Width")]
        public int Width { get; set; }

        [XmlElement("Orientation")]
        public bool IsLandscape { get; set; }

        public void CreatePlate(int length, int width, bool isLandscape, int corner, Point topleft, int row, int number,
            bool rasterScan)
        {
            Number = number;
            Row = row;
            IsLandscape = isLandscape;
            StartCorner = corner;
            Column = number;

            DatumX = topleft.X;
            DatumY = topleft.Y;
            Length = length;
            Width = width;
            RasterFlag = rasterScan;
        }
    }
}
