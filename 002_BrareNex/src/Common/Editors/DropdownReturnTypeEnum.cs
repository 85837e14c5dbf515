/*
 * Byte-backed return kinds; LookupValue sits apart at 10 from the two integer kinds.
 */
namespace BrareNex.Common.Editors
{
    public enum DropdownReturnTypeEnum : byte
    {
        Int16 = 0,
        Int = 1,
        LookupValue = 10
    }
}
