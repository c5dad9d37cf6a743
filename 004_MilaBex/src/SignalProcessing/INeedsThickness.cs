/*
 * Interface for components that take a thickness as a decimal value.
 */
namespace MilaBex.SignalProcessing
{
    public interface INeedsThickness
    {
        void SetThickness(decimal thickness);
    }
}
