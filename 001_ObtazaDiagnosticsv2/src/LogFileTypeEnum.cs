/*
 * Formats a log file can be written in: HTML, CSV or XML.
 */
namespace Obtaza.Diagnostics.v2
{
    public enum LogFileTypeEnum
    {
        HTMLFormat = 0,
        CSVFormat = 1,
        XMLFormat = 2
    }
}
