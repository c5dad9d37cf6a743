/*
 * Interface for objects that print themselves into a given PrintElement.
 */
namespace MilaBex.Printing
{
    public interface IPrintable
    {
        void Print(PrintElement element);
    }
}
