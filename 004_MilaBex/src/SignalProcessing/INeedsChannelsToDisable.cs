namespace MilaBex.SignalProcessing
{
    /// <summary>
    /// Indicates that a ditital filter needs a count of channels to disable
    /// </summary>
    public interface INeedsChannelsToDisable
    {
        /// <summary>
        /// Sets the channels to disable.
        /// </summary>
        /// <param name="channelsToDisable">The channels to disable.</param>
        void SetChannelsToDisable(int channelsToDisable);
    }
}
