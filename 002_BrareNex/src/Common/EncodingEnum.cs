/*
 * Byte-backed text encoding choices, with UTF8 as the zero default.
 */
using BrareNex.Common.Extensions;
using BrareNex.Common.Localization;

namespace BrareNex.Common
{
    public enum EncodingEnum : byte
    {
        UTF8 = 0,
        UTF32 = 2,
        ASCII = 3,
        Unicode = 10
    }
}
