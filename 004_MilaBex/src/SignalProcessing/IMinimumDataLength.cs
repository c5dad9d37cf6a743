namespace MilaBex.SignalProcessing
{
    /// <summary>
    /// A minimum data length that must be contained in a wave
    /// </summary>
    public interface IMinimumDataLength
    {
        /// <summary>
        /// Returns the smallest data length the implementing filter accepts in a wave.
        /// </summary>
        int GetMinimumDataLength();
    }
}
