/*
 * Byte-backed combo key modes in three value groups: below 10, the 10s and the 20s.
 */
namespace BrareNex.Libraries
{
    public enum ComboKeyModeEnum : byte
    {
        _Default = 0,
        Code_or_ID = 1,
        Name = 2,

        ID = 10,
        Code = 11,

        Old_Code_or_ID = 21,
        Old_ID = 22
    }
}
