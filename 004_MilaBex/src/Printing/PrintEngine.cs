namespace MilaBex.Printing
{
    /// <summary>
    /// Lays out and draws print primitives.
    /// </summary>
    public class PrintEngine
    {
    }
}
