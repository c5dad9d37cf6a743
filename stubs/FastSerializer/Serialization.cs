// Stand-in for the FastSerializer library (SerializationWriter/SerializationReader), which no
// registry here serves. Only the members MilaBex calls: values go into one byte buffer in the order
// they are written; objects other than primitives go through BinaryFormatter.
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

namespace FastSerializer.Serialization
{
    public class SerializationWriter
    {
        private readonly MemoryStream stream = new MemoryStream();
        private readonly BinaryWriter writer;

        public SerializationWriter()
        {
            writer = new BinaryWriter(stream);
        }

        public void Write(int value) => writer.Write(value);

        public void Write(bool value) => writer.Write(value);

        /// <summary>
        /// Writes a null flag, then the object through BinaryFormatter when there is one.
        /// </summary>
        public void WriteObject(object value)
        {
            writer.Write(value != null);
            if (value == null) return;
            writer.Flush();
            new BinaryFormatter().Serialize(stream, value);
        }

        public byte[] ToArray()
        {
            writer.Flush();
            return stream.ToArray();
        }
    }

    public class SerializationReader
    {
        private readonly MemoryStream stream;
        private readonly BinaryReader reader;

        public SerializationReader(byte[] data)
        {
            stream = new MemoryStream(data);
            reader = new BinaryReader(stream);
        }

        public int ReadInt32() => reader.ReadInt32();

        public bool ReadBoolean() => reader.ReadBoolean();

        public object ReadObject()
        {
            return reader.ReadBoolean() ? new BinaryFormatter().Deserialize(stream) : null;
        }
    }
}
