namespace MilaBex.Controls
{
    /// <summary>
    /// A method signature for changes in percentage
    /// </summary>
    /// <param name="percentValue">The percentage value.</param>
    public delegate void PercentageChanged(int percentValue);
}
