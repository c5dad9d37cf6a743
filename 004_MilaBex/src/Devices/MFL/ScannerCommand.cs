using System.Diagnostics.CodeAnalysis;

namespace MilaBex.Devices.MFL
{
    [SuppressMessage("ReSharper", "InconsistentNaming")]
    public enum ScannerCommand
    {
        /// <summary>
        /// Resets the device.
        /// </summary>
        ResetDevice = 128,
        /// <summary>
        /// Writes, reads and saves values to the EEPROM.
        /// </summary>
        EEPROM = 130,
        /// <summary>
        /// Sets the bias values.
        /// </summary>
        SetBias = 131,
        /// <summary>
        /// Sets the gain values.
        /// </summary>
        SetGain = 132,
        /// <summary>
        /// Gets the ADC values.
        /// </summary>
        GetAdcValue = 133,
        /// <summary>
        /// Values 134 to 138 are explicit; 139 to 143 are unused.
        /// </summary>
        EncoderCaptureStart = 134,
        EncoderCaptureStop = 135,
        SendChannelRangeCommand = 136,
        GetBias = 137,
        GetGain = 138,
        /// <summary>
        /// Set to switch from  frequency output to LCD control output using the T0 pin to trigger LCD update
        /// </summary>
        SetLcdFullScreenMode = 144,
        /// <summary>
        /// Set to stop LCD updates. Command Val = 0 to pause. Command Val = 1 to continue
        /// </summary>
        SetLcdPause = 145,
        /// <summary>
        /// Unnumbered members continue from 145, so these are 146 to 150; inserting one here shifts
        /// every later code.
        /// </summary>
        SetAdcSignalSource,
        SetAdcReferenceSource,
        SetMuxChannel,
        SetAdcDiagnosticSignalValue,
        SetAdcReferenceValue,
        /// <summary>
        /// Set explicitly, leaving 151 and 152 unused; the members after it run 154 to 159.
        /// </summary>
        SendBatchConfig = 153,

        GetAllSettingsFromDevice,
        SendBatchSettingsStream,
        StreamPosition,
        QueryPosition,
        AutoBiasEncoderCaptureInitialise,

        SendAllSettingsToDevice
    }
}
