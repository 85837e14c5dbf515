/*
 * Byte-backed hash choices, with None at zero and MD5 at 5.
 */
namespace BrareNex.Common
{
    public enum HashingEnum : byte
    {
        None = 0,
        SHA1 = 1,
        SHA256 = 2,
        MD5 = 5
    }
}
