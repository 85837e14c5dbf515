/*
 * Short-backed comparison operators, with None at -1 and Not_Equal at 20.
 */
namespace BrareNex.Common
{
    public enum OperatorEnum : short
    {
        None = -1,
        Equal = 0,
        Like = 1,
        Greater_Than = 5,
        Less_Than = 6,
        Not_Equal = 20
    }
}
