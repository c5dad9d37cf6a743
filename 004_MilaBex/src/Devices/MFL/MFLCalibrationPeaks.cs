using System;

namespace MilaBex.Devices.MFL
{
    /// <summary>
    /// The calibration peaks of an MFL scanner, stored with each calibration trace.
    /// </summary>
    [Serializable]
    public class MFLCalibrationPeaks
    {
    }
}
