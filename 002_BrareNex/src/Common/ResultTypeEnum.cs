/*
 * Result severities from Critical at zero up to Success at 3.
 */
namespace BrareNex.Common
{
    public enum ResultTypeEnum
    {
        Critical = 0,
        Warning = 1,
        Info = 2,
        Success = 3
    }
}
