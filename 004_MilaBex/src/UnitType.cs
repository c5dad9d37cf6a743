namespace MilaBex
{
    /// <summary>
    /// The units that can be showin throughout the application
    /// </summary>
    public enum UnitType
    {
        /// <summary>
        /// Millimeters
        /// </summary>
        Mm,
        /// <summary>
        /// Centimeters
        /// </summary>
        Cm,
        /// <summary>
        /// Inches
        /// </summary>
        In,
        /// <summary>
        /// Feet
        /// </summary>
        Ft
    }
}
