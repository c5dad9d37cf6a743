/*
 * Enumerates the tracking gate choices No and Yes, with No first.
 */
namespace MilaBex
{
    public enum TrackingGate
    {
        No, Yes
    }
}
