namespace MilaBex.Printing
{
    /// <summary>
    /// A part of a printed document that printable objects write into.
    /// </summary>
    public class PrintElement
    {
    }
}
