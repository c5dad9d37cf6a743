/*
 * Enumerates the two FMTank file format versions, V1 and V2.
 */
namespace MilaBex.FileFormats.FMTank
{
    public enum FileFormatVersion
    {
        V1, V2
    }
}
