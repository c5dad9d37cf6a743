/*
 * Parameterless void delegate used to notify listeners of a data issue.
 */
namespace MilaBex.SignalProcessing
{
    public delegate void DataIssue();
}
