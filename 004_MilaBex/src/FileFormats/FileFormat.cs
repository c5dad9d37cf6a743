using MilaBex.FileFormats.FMTank;

namespace MilaBex.FileFormats
{
    public static class FileFormat
    {
        /// <summary>
        /// The latest file format version, embedded in what is serialized. SandboxOutput writes
        /// and reads the version 0 (V1) layout.
        /// </summary>
        public static readonly FileFormatVersion Version = FileFormatVersion.V1;
    }
}
