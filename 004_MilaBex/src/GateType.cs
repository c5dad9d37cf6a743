/*
 * Enumerates four gate types: peak, flank, fixed and amplitude.
 */
namespace MilaBex
{
    public enum GateType
    {
        Peak, Flank, Fixed, Amplitude
    }
}
