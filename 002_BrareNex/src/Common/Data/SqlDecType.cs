/*
 * Short-backed decimal and money kinds with explicit, non-sequential values.
 */
namespace BrareNex.Common.Data
{
    public enum SqlDecType : short
    {
        Decimal = 5,
        Money = 9,
        SmallMoney = 17,
        Float = 6
    }
}
