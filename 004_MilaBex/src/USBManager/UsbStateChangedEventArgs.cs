using System;

namespace MilaBex.USBManager
{
    /// <summary>
    /// Allows Users Of The Library To Handle When The Connected Usb Device States Change.
    /// </summary>
    public class UsbStateChangedEventArgs: EventArgs
    {
        /// <summary>
        /// Readonly field set once by the constructor, so no handler can change the state others
        /// see.
        /// </summary>
        public readonly UsbStateChange StateChange;

        /// <summary>
        /// Initializes a new instance of the <see cref="UsbStateChangedEventArgs"/> class.
        /// </summary>
        /// <param name="deviceState">State of the device.</param>
        public UsbStateChangedEventArgs(UsbStateChange deviceState)
        {
            StateChange = deviceState;
        }
    }
}
