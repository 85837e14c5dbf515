/*
 * Byte-backed width choices; no member is zero, so a default value matches no name.
 */
namespace BrareNex.Common.Editors
{
    public enum FieldWidthEnum : byte
    {
        Short = 1,
        Double = 2,
        Triple = 3,
        Full = 10,
        DefaultLong = 20
    }
}
