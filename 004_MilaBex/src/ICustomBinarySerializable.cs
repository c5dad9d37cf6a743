using System.IO;

namespace MilaBex
{
    /// <summary>
    /// Used to manually and efficiently serialize an object instead of using .net's own BinaryFormatter
    /// </summary>
    public interface ICustomBinarySerializable
    {
        void WriteDataTo(BinaryWriter _Writer);
        /// <summary>
        /// Must read fields in exactly the order WriteDataTo wrote them.
        /// </summary>
        void SetDataFrom(BinaryReader _Reader);
    }
}
