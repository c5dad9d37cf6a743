namespace MilaBex.USBManager
{
    /// <summary>
    /// Used to notify subscribers of a state change that has occurred with an FTDI device
    /// </summary>
    public enum UsbStateChange
    {
        /// <summary>
        /// Added is 0, so a default value reads as Added.
        /// </summary>
        Added,
        Removing,
        Removed
    }
}
