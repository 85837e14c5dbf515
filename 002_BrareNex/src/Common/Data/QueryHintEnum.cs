/*
 * Byte-backed query hint choices, with none as the zero default.
 */
namespace BrareNex.Common.Data
{
    public enum QueryHintEnum : byte
    {
        none = 0,
        nolock = 1,
        readpast = 2
    }
}
