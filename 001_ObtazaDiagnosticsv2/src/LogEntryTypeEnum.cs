/*
 * Severity values for log entries, numbered 0 to 3, with UnexpectedError at 9.
 */
namespace Obtaza.Diagnostics.v2
{
    public enum LogEntryTypeEnum
    {
        Comment = 0,
        Information = 1,
        Warning = 2,
        Error = 3,
        UnexpectedError = 9
    }
}
