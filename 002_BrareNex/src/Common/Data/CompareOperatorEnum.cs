/*
 * Byte-backed comparison operators with fixed values; Not_Equal sits apart at 20.
 */
namespace BrareNex.Common.Data
{
    public enum CompareOperatorEnum : byte
    {
        Equals = 0,
        Like = 1,
        In = 2,
        Greater_Equal = 3,
        Less_Equal = 4,
        Greater_Than = 5,
        Less_Than = 6,
        Between = 7,
        Not_Equal = 20
    }
}
