namespace MilaBex.USBManager
{
    /// <summary>
    /// Handles USB Attached / Removed
    /// </summary>
    public delegate void UsbStateChangedEventHandler(UsbStateChangedEventArgs e);
}
