/*
 * Enumerates two time output formats, digital and textual, with Digital first.
 */
namespace MilaBex
{
    public enum TimeOutputFormat
    {
        Digital, Textual
    }
}
