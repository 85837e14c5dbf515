/*
 * Byte-backed cipher and mode pairs, with None at zero and the AES values from 11.
 */
namespace BrareNex.Common
{
    public enum EncryptionEnum : byte
    {
        None = 0,
        TripleDES_CBC = 1,
        TripleDES_ECB = 2,

        AES_CBC = 11,
        AES_ECB = 12
    }
}
