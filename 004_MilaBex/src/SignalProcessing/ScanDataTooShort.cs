/*
 * Parameterless void delegate used to signal that scan data is too short.
 */
namespace MilaBex.SignalProcessing
{
    public delegate void ScanDataTooShort();
}
