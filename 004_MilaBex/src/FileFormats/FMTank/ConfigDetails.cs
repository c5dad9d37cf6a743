using System;

namespace MilaBex.FileFormats.FMTank
{
    /// <summary>
    /// Calibration details of a scan configuration.
    /// </summary>
    [Serializable]
    public class ConfigDetails
    {
        /// <summary>
        /// Calibration peak values per band: PeaksList[band][peak].
        /// </summary>
        public int[][] PeaksList;
    }
}
