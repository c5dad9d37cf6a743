namespace MilaBex.Devices.MFL
{
    /// <summary>
    /// Calibration type enumeration - cast out for each firmware version
    /// </summary>
    public enum CalibrationType
    {
        /// <summary>
        /// V1 is 0, so a default value selects the first calibration type.
        /// </summary>
        V1,
        V2
    }
}
