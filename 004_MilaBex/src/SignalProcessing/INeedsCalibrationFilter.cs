using MilaBex.FileFormats.FMTank;

namespace MilaBex.SignalProcessing
{
    /// <summary>
    /// Peaks and top-bottom thresholding arrive in one call, so implementers always receive them
    /// together.
    /// </summary>
    public interface INeedsCalibrationFilter
    {
        /// <summary>
        /// Sets the calibration peaks.
        /// </summary>
        /// <param name="peaks">The peaks.</param>
        /// <param name="TopBottomThresholding"></param>
        void SetCalibrationPeaks(ConfigDetails peaks, TopBottomSetting TopBottomThresholding);
    }
}
