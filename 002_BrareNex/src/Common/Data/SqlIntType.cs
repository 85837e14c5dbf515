/*
 * Short-backed integer kinds; BigInt holds zero, so it is the default value.
 */
namespace BrareNex.Common.Data
{
    public enum SqlIntType : short
    {
        Int = 8,
        TinyInt = 20,
        SmallInt = 16,
        BigInt = 0
    }
}
