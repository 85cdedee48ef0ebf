/*
 * Shared string constants used as placeholder text, such as "Unknown".
 */
namespace Obtaza.CodeBase.v2
{
    public class Declarations
    {
        public const string UNKNOWN = "Unknown";
        public const string TBA = "TBA";
        public const string NA = "NA";
    }
}
