/*
 * Parameterless void delegate used to notify listeners that data is not suitable.
 */
namespace MilaBex.SignalProcessing
{
    public delegate void DataNotSuitable();
}
