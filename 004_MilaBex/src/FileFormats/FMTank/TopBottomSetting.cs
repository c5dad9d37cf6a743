using System;

namespace MilaBex.FileFormats.FMTank
{
    /// <summary>
    /// Top and bottom surface thresholding handed to calibration filters with the peaks.
    /// </summary>
    [Serializable]
    public class TopBottomSetting
    {
    }
}
