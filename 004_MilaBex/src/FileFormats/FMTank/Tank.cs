using System;
using System.Xml.Serialization;

namespace MilaBex.FileFormats.FMTank
{
    /// <summary>
    /// The inspection header, kept as XML in Inspections\&lt;name&gt;\&lt;name&gt;.fm3insp. Its plates lie
    /// in their own files below that folder.
    /// </summary>
    public class Tank
    {
        public string Company;
        public string Client;
        public string Location;
        public string TankId;
        public DateTime InspectionDate;
        public string EquipmentSerial;
        public string Operator;
        public int NumberOfAnnulars;
        public double AnnularWidth;
        public double Diameter;

        /// <summary>
        /// Width of the data a track of this equipment holds, centred in the plate's track width.
        /// </summary>
        public int ScanWidth = 250;

        /// <summary>
        /// The inspection name, taken from the file name.
        /// </summary>
        [XmlIgnore] public string Name;
    }
}
