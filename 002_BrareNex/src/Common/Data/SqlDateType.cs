/*
 * Short-backed date and time kinds, each pinned to an explicit value.
 */
namespace BrareNex.Common.Data
{
    public enum SqlDateType : short
    {
        Date = 31,
        DateTime = 4,
        DateTime2 = 33,
        Time = 32,
        SmallDateTime = 15
    }
}
