/*
 * Date parts from year (0) to second (6), with none at -1.
 */
namespace BrareNex.Common
{
    public enum DatePartEnum : short
    {
        none = -1,
        year = 0,
        month = 1,
        week = 2,
        day = 3,
        hour = 4,
        minute = 5,
        second = 6
    }
}
