using System.IO;
using System.Xml.Serialization;

namespace TankConverter.Floormap
{
    public static class XmlSerializerHelper
    {
        /// <summary>
        /// T must be public with a parameterless constructor for XmlSerializer; a missing file
        /// throws.
        /// </summary>
        public static T LoadFromXml<T>(string filename)
        {
            T obj;
            // Opens a file and deserializes the object from it.
            using (TextReader reader = new StreamReader(filename))
            {
                var serializer = new XmlSerializer(typeof(T));

                // Calls the Deserialize method and casts to the object type.
                obj = (T)serializer.Deserialize(reader);
            }
            return obj;
        }

        /// <summary>
        /// StreamWriter overwrites an existing file.
        /// </summary>
        public static void SaveToXml<T>(T serializableObject, string filename)
        {
            using (TextWriter textWriter = new StreamWriter(filename))
            {
                var serializer = new XmlSerializer(typeof(T));
                serializer.Serialize(textWriter, serializableObject);
            }
        }
    }
}
