/*
 * Models one floor-map plate: its grid position, datum point, units and scan date, plus the Track
 * scans taken on it. AddTrack numbers each track from a private counter, and GetTrack, DeleteTrack
 * and UpdateTrack all find tracks by that ScanNumber, so a track needs that number before the
 * others can reach it. Deleting only flags a track, so it stays in the list. Public properties
 * carry XmlSerializer names for saving, while the tracks are left out of the XML. Clone makes a
 * reflection copy that shares the Track objects; Copy makes a BinaryFormatter deep copy.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.Serialization.Formatters.Binary;
using System.Xml.Serialization;

namespace TankConverter.Floormap
{
    public enum DatumLocation
    {
        /// <summary>
        /// Numbering starts at 1, so TopRight is 2, BottomRight 3 and BottomLeft 4; the default
        /// value 0 has no name.
        /// </summary>
        TopLeft = 1,
        TopRight,
        BottomRight,
        BottomLeft
    }

    public enum Measurement
    {
        /// <summary>
        /// First member, so a new Plate's Metric property defaults to Metric.
        /// </summary>
        Metric,
        Imperial
    }

    [Serializable]
    public class Plate : ICloneable
    {
        /// <summary>
        /// Left out of the plate's XML, so a plate loaded from XML starts with an empty track list.
        /// </summary>
        [XmlIgnore]
        protected List<Track> PlateScans = new List<Track>();

        [XmlIgnore] private int _defectCounter;

        
        /// <summary>
        /// Private, so XmlSerializer does not save it, and a plate loaded from XML numbers its next
        /// track 1 again.
        /// </summary>
        [XmlIgnore] private int _scanCounter;

        [XmlElement("MeasurementUnits")]
        public Measurement Metric { get; set; }

        [XmlIgnore]
        public int OverallNumber { get; set; }

        [XmlElement("Index")]
        public int Number { get; set; }
        
        [XmlElement("Row")]
        public int Row { get; set; }

        [XmlElement("Column")]
        public int Column { get; set; }

        [XmlElement("DatumLocation")]
        public int StartCorner { get; set; }

        /// <summary>
        /// Deleted and Completed are not saved to XML and read back as false.
        /// </summary>
        [XmlIgnore]
        public bool Deleted { get; set; }

        [XmlElement("Raster")]
        public bool RasterFlag { get; set; }

        [XmlIgnore]
        public bool Completed { get; set; }

        [XmlElement("ScanDate")]
        public DateTime Scandate { get; set; }

        [XmlElement("DatumX")]
        public float DatumX { get; set; }

        [XmlElement("DatumY")]
        public float DatumY { get; set; }

        public Track GetTrack(int trackNumber)
        {
            // Returns null when no track has that number.
            return PlateScans.Find(delegate (Track item)
            {
                return item.ScanNumber == trackNumber;
            });
        }

        public List<Track> GetTracks()
        {
            // Returns the live list, not a copy: changes made through it change the plate, and
            // tracks added there skip AddTrack's numbering.
            return PlateScans;
        }

        public void AddTrack(Track source)
        {
            // The counter is bumped first, so numbers start at 1, and a number is not reused,
            // since deleted tracks stay in the list.
            _scanCounter++;
            source.ScanNumber = _scanCounter;
            PlateScans.Add(source);
        }

        public void DeleteTrack(int trackNumber)
        {
            var track = PlateScans.Find(delegate (Track item)
            {
                return item.ScanNumber == trackNumber;
            });
            // If no track has the number, track is null and this throws NullReferenceException.
            // The write-back stores the same object Find returned, so the flag is already in the
            // list.
            track.Deleted = true;
            UpdateTrack(track);
        }

        public void UpdateTrack(Track source)
        {
            // FindIndex gives -1 when no track has source's number, and the indexer then throws
            // ArgumentOutOfRangeException.
            PlateScans[PlateScans.FindIndex(delegate (Track item)
            {
                return item.ScanNumber == source.ScanNumber;
            })] = source;
        }

        public int TrackCount()
        {
            // Deleted tracks are counted too.
            return PlateScans.Count;
        }

        /// <summary>
        /// Reflection clone over the instance fields, starting from a memberwise copy (which holds
        /// the base class's private fields too); pairs fields by position, relying on source and
        /// clone being the same type.
        /// </summary>
        public object Clone()
        {
            // Every field already holds the source's value before the loop runs.
            object theClone = this.MemberwiseClone();
            const BindingFlags instanceFields = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;
            FieldInfo[] newFields = theClone.GetType().GetFields(instanceFields);
            int i = 0;

            foreach (FieldInfo fi in this.GetType().GetFields(instanceFields))
            {
                // Clone fields that want to be cloned.
                if (fi.FieldType.GetInterface("ICloneable", true) != null)
                {
                    ICloneable cloneableField = (ICloneable)fi.GetValue(this);
                    newFields[i].SetValue(theClone, cloneableField.Clone());
                }
                else
                {
                    newFields[i].SetValue(theClone, fi.GetValue(this));
                }
                // A list or dictionary copied by reference gets its own copy of the items before
                // the writes below, so they touch the clone's only.
                if (fi.FieldType.GetInterface("IEnumerable", true) != null)
                {
                    IEnumerable cloneableEnumerable = (IEnumerable)fi.GetValue(this);
                    Type fieldType = newFields[i].FieldType;

                    bool isList = fieldType.GetInterface("IList", true) != null;
                    bool isDictionary = fieldType.GetInterface("IDictionary", true) != null;
                    int j = 0;
                    // For PlateScans, List<Track> is not ICloneable, so the clone got the same
                    // list reference; this check sees that and builds a new list from it through
                    // List's collection constructor.
                    if ((isList || isDictionary) && newFields[i].GetValue(theClone) == cloneableEnumerable)
                        newFields[i].SetValue(theClone, Activator.CreateInstance(fieldType, cloneableEnumerable));
                    if (isList)
                    {
                        // The clone's list holds the same items as the source's by now.
                        IList list = (IList)newFields[i].GetValue(theClone);
                        foreach (object item in cloneableEnumerable)
                        {
                            if (item.GetType().GetInterface("ICloneable", true) != null)
                            {
                                ICloneable clone = (ICloneable)item;
                                // j counts every item, cloned or not, so it stays at the item's
                                // position in the new list. Track is not ICloneable, so cloned
                                // plates end up with separate lists that hold the same Track
                                // objects.
                                list[j] = clone.Clone();
                            }
                            j++;
                        }
                    }
                    // Do the same as above for dictionaries.
                    else if (isDictionary)
                    {
                        IDictionary dict = (IDictionary)newFields[i].GetValue(theClone);
                        j = 0;
                        foreach (DictionaryEntry item in cloneableEnumerable)
                        {
                            if (item.Value.GetType().GetInterface("ICloneable", true) != null)
                            {
                                ICloneable clone = (ICloneable)item.Value;
                                dict[item.Key] = clone.Clone();
                            }
                            j++;
                        }
                    }
                }
                i++;
            }

            return theClone;
        }

        public object Copy()
        {
            // Serializing and reading back gives a deep copy of the whole graph as the same
            // runtime type, with the tracks and their data included; XmlIgnore has no effect on
            // BinaryFormatter.
            using (var memoryStream = new MemoryStream())
            {
                var binaryFormatter = new BinaryFormatter();
                binaryFormatter.Serialize(memoryStream, this);
                // Rewind so Deserialize reads from the start of what was just written.
                memoryStream.Position = 0;
                return binaryFormatter.Deserialize(memoryStream);
            }
        }
    }
}
