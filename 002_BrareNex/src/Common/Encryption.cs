/*
 * Wraps the platform's TripleDES and AES behind string keys and IVs. Each key or IV string is
 * encoded, hashed and resized to the algorithm's key or block size. The static To methods return
 * raw bytes or Base64, the From methods reverse them, and Encrypt/Decrypt pick the algorithm and
 * mode from an EncryptionEnum. An instance stores Value, Key, IV and OnError and forwards them to
 * the same statics. Encryption failures give empty output. Decryption failures give the OnError
 * text with {error} replaced by the exception message. TripleDES decryption retries once with a
 * legacy ECB setup keyed by MD5.
 */
using System.Text;
using System.IO;
using System.Security.Cryptography;
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using System;

namespace BrareNex.Common
{
    ///<summary>Encryption utilities</summary>
    public class Encryption
    {
        //============================== Backend ==============================//
        #region [ Backend ]
        internal const string DefaultIV = "PR@-x23!";

        #region [ Providers ]
        /// <summary>
        /// The key is the SHA-1 of Key resized to KeySize/8 bytes. At TripleDES's default 192 bits
        /// that is 24 bytes, so the 20-byte hash is padded with 4 zero bytes. The IV is the first
        /// BlockSize/8 = 8 bytes of the IV string's SHA-1.
        /// </summary>
        internal static SymmetricAlgorithm GetTripleDes(string Key, string IV = DefaultIV, CipherMode Cipher = CipherMode.CBC, PaddingMode Padding = PaddingMode.PKCS7, EncodingEnum Encode = EncodingEnum.UTF8)
        {
            TripleDES cp = System.Security.Cryptography.TripleDES.Create();
            cp.Mode = Cipher;
            cp.Padding = Padding;
            cp.Key = HashSha1(Key, cp.KeySize / 8, Encode);
            // An empty IV falls back to DefaultIV. GetAes has no such fallback.
            cp.IV = HashSha1(IV.IsEmpty() ? DefaultIV : IV, cp.BlockSize / 8, Encode);
            return cp;
        }
        
        /// <summary>
        /// The key is the full 16-byte MD5 of Key, which TripleDES takes as a two-key key. No IV is
        /// set; the default ECB mode uses none.
        /// </summary>
        internal static SymmetricAlgorithm GetTripleDesLegacy(string Key, CipherMode Cipher = CipherMode.ECB, PaddingMode Padding = PaddingMode.PKCS7, EncodingEnum Encode = EncodingEnum.UTF8)
        {
            TripleDES cp = System.Security.Cryptography.TripleDES.Create();
            cp.Mode = Cipher;
            cp.Padding = Padding;
            cp.Key = HashMD5(Key, 0, Encode);
            return cp;
        }
        
        #endregion[ Providers ]
        //=== Encode / Decode ===//
        #region [ Encode / Decode ]

        public static byte[] ToTripleDes_Bytes(string Value, string Key, string IV = DefaultIV, CipherMode Cipher = CipherMode.CBC, PaddingMode Padding = PaddingMode.PKCS7, EncodingEnum Encode = EncodingEnum.UTF8)
        {
            // Any failure, for example a null Value making GetBytes throw, is swallowed and yields
            // an empty array. ToTripleDes_String then turns that into an empty Base64 string.
            try
            {
                using (SymmetricAlgorithm cp = GetTripleDes(Key, IV, Cipher, Padding, Encode))
                {
                    byte[] ValueBytes = GetEncoding(Encode).GetBytes(Value);
                    using (ICryptoTransform etr = cp.CreateEncryptor())
                    {
                        return etr.TransformFinalBlock(ValueBytes, 0, ValueBytes.Length);
                    }
                }
            }
            catch (System.Exception ) { return new byte[0]; }
        }

        public static string ToTripleDes_String(string Value, string Key, string IV = DefaultIV, CipherMode Cipher = CipherMode.CBC, PaddingMode Padding = PaddingMode.PKCS7, EncodingEnum Encode = EncodingEnum.UTF8)
        { return Convert.ToBase64String(ToTripleDes_Bytes(Value, Key, IV, Cipher, Padding, Encode)); }

        /// <summary>
        /// Decryption is tried first with the requested mode. If that throws, it is retried with
        /// the legacy provider, which always uses ECB and PKCS7 whatever was requested. The outer
        /// catch returns OnError only when both attempts fail.
        /// </summary>
        public static string FromTripleDes(byte[] EncryptedValue, string Key, string IV = DefaultIV, string OnError = "!ERROR!", CipherMode Cipher = CipherMode.CBC, PaddingMode Padding = PaddingMode.PKCS7, EncodingEnum Encode = EncodingEnum.UTF8)
        {
            try
            {
                using (SymmetricAlgorithm cp = GetTripleDes(Key, IV, Cipher, Padding, Encode))
                {
                    try
                    {
                        using (ICryptoTransform etr = cp.CreateDecryptor())
                        {
                            return GetEncoding(Encode).GetString(etr.TransformFinalBlock(EncryptedValue, 0, EncryptedValue.Length));
                        }
                    }
                    catch (Exception )
                    {
                        // try legacy...
                        using (SymmetricAlgorithm cpL = GetTripleDesLegacy(Key, CipherMode.ECB, PaddingMode.PKCS7, Encode))
                        {
                            using (ICryptoTransform etr = cpL.CreateDecryptor())
                            {
                                return GetEncoding(Encode).GetString(etr.TransformFinalBlock(EncryptedValue, 0, EncryptedValue.Length));
                            }
                        }
                    }
                }
            }
            catch (Exception ex) { return OnError.Replace("{error}", ex.Message); }
        }

        /// <summary>
        /// Convert.FromBase64String runs before the guarded overload. Null or malformed Base64
        /// therefore throws to the caller instead of returning OnError.
        /// </summary>
        public static string FromTripleDes(string EncryptedValue, string Key, string IV = DefaultIV, string OnError = "!ERROR!", CipherMode Cipher = CipherMode.CBC, PaddingMode Padding = PaddingMode.PKCS7, EncodingEnum Encode = EncodingEnum.UTF8) => FromTripleDes(Convert.FromBase64String(EncryptedValue), Key, IV, OnError, Cipher, Padding, Encode);


        //-------- AES ------------//
        internal static SymmetricAlgorithm GetAes(string Key, string IV, CipherMode CipherMode = CipherMode.CBC, PaddingMode Padding = PaddingMode.PKCS7, EncodingEnum Encode = EncodingEnum.UTF8)
        {
            // must be the same crypto parameters 
            Aes cp = System.Security.Cryptography.Aes.Create();
            // With AES's default 256-bit key, the 20-byte SHA-1 is padded with 12 zero bytes to
            // 32. The IV takes the first 16 bytes of its hash. An empty IV string is hashed as
            // given, not replaced by DefaultIV.
            cp.Key = HashSha1(Key, cp.KeySize / 8, Encode);
            cp.IV = HashSha1(IV, cp.BlockSize / 8, Encode);
            cp.Mode = CipherMode;
            cp.Padding = Padding;
            return cp;
        }
        
        /// <summary>
        /// Same shape as ToTripleDes_Bytes: the exception is swallowed and an empty array is
        /// returned, which becomes an empty string in ToAes_String.
        /// </summary>
        public static byte[] ToAes_Bytes(string Value, string Key, string IV = DefaultIV, CipherMode CipherMode = CipherMode.CBC, PaddingMode Padding = PaddingMode.PKCS7, EncodingEnum Encode = EncodingEnum.UTF8)
        {
            try
            {
                using (SymmetricAlgorithm cp = GetAes(Key, IV, CipherMode, Padding, Encode))
                {
                    byte[] ValueBytes = GetEncoding(Encode).GetBytes(Value);
                    using (ICryptoTransform etr = cp.CreateEncryptor())
                    {
                        return etr.TransformFinalBlock(ValueBytes, 0, ValueBytes.Length);
                    }
                }
            }
            catch (Exception ) { return new byte[0]; }
        }

        public static string ToAes_String(string Value, string Key, string IV = DefaultIV, CipherMode CipherMode = CipherMode.CBC, PaddingMode Padding = PaddingMode.PKCS7, EncodingEnum Encode = EncodingEnum.UTF8)
        { return Convert.ToBase64String(ToAes_Bytes(Value, Key, IV, CipherMode, Padding, Encode)); }

        /// <summary>
        /// Unlike FromTripleDes, there is no fallback: a wrong key, IV or padding goes straight to
        /// the OnError text.
        /// </summary>
        public static string FromAes(byte[] EncryptedValue, string Key, string IV = DefaultIV, string OnError = "!ERROR!", CipherMode CipherMode = CipherMode.CBC, PaddingMode Padding = PaddingMode.PKCS7, EncodingEnum Encode = EncodingEnum.UTF8)
        {
            try
            {
                using (SymmetricAlgorithm cp = GetAes(Key, IV, CipherMode, Padding, Encode))
                {
                    using (ICryptoTransform etr = cp.CreateDecryptor())
                    {
                        return GetEncoding(Encode).GetString(etr.TransformFinalBlock(EncryptedValue, 0, EncryptedValue.Length));
                    }
                }
            }
            catch (Exception ex) { return OnError.Replace("{error}", ex.Message); }
        }

        /// <summary>
        /// Base64 decoding happens outside the try in the byte overload, so bad input throws rather
        /// than producing OnError.
        /// </summary>
        public static string FromAes(string EncryptedValue, string Key, string IV = DefaultIV, string OnError = "!ERROR!", CipherMode CipherMode = CipherMode.CBC, PaddingMode Padding = PaddingMode.PKCS7, EncodingEnum Encode = EncodingEnum.UTF8) => FromAes(Convert.FromBase64String(EncryptedValue), Key, IV, OnError, CipherMode, Padding, Encode);


        /// <summary>
        /// Only the two _ECB members switch to ECB; every other mode uses CBC. AES is chosen by the
        /// enum name's "AES" prefix, None passes Value through, and anything else goes to
        /// TripleDES. Example: TripleDES_ECB gives TripleDES in ECB with PKCS7.
        /// </summary>
        public static string Encrypt(string Value, string Key, string IV, EncryptionEnum Mode = EncryptionEnum.AES_CBC, EncodingEnum Encode = EncodingEnum.UTF8)
        {
            CipherMode cm = CipherMode.CBC;
            if (Mode.IsIn(EncryptionEnum.AES_ECB, EncryptionEnum.TripleDES_ECB)) cm = CipherMode.ECB;
            if (Mode.ToString().StartsWith("AES"))
                return ToAes_String(Value, Key, IV, cm, PaddingMode.PKCS7, Encode);
            else if (Mode == EncryptionEnum.None) return Value;
            else
                return ToTripleDes_String(Value, Key, IV, cm, PaddingMode.PKCS7, Encode);
        }

        /// <summary>
        /// Mirrors Encrypt's choice so a value round-trips only with the same Mode, Key, IV and
        /// Encode. The TripleDES branch also gets the legacy retry.
        /// </summary>
        public static string Decrypt(string EncryptedValue, string Key, string IV, EncryptionEnum Mode = EncryptionEnum.AES_CBC, EncodingEnum Encode = EncodingEnum.UTF8, string OnError = "!ERROR!")
        {
            CipherMode cm = CipherMode.CBC;
            if (Mode.IsIn(EncryptionEnum.AES_ECB, EncryptionEnum.TripleDES_ECB)) cm = CipherMode.ECB;
            if (Mode.ToString().StartsWith("AES"))
                return FromAes(EncryptedValue, Key, IV, OnError, cm, PaddingMode.PKCS7, Encode);
            else if (Mode == EncryptionEnum.None) return EncryptedValue;
            else
                return FromTripleDes(EncryptedValue, Key, IV, OnError, cm, PaddingMode.PKCS7, Encode);
        }
        #endregion[ Encode / Decode ]

        #region [ Extra ]
        /// <summary>
        /// Any value without a case, including UTF8 itself, maps to UTF-8.
        /// </summary>
        public static Encoding GetEncoding(EncodingEnum Type)
        {
            switch (Type)
            {
                case EncodingEnum.ASCII: return Encoding.ASCII;
                case EncodingEnum.UTF32: return Encoding.UTF32;
                case EncodingEnum.Unicode: return Encoding.Unicode;
                default: return Encoding.UTF8;
            }
        }

        /// <summary>
        /// A maxLength above zero truncates or zero-pads the 20-byte SHA-1 to that length. Zero or
        /// less keeps all 20 bytes.
        /// </summary>
        public static byte[] HashSha1(string key, int maxLength = 0, EncodingEnum Encode = EncodingEnum.UTF8)
        {
            byte[] hash = SHA1.Create().ComputeHash(GetEncoding(Encode).GetBytes(key));
            if (maxLength > 0) Array.Resize<byte>(ref hash, maxLength);
            return hash;
        }
        /// <summary>
        /// Same resizing rule on a 32-byte SHA-256 digest.
        /// </summary>
        public static byte[] HashSha256(string key, int maxLength = 0, EncodingEnum Encode = EncodingEnum.UTF8)
        {
            byte[] hash = SHA256.Create().ComputeHash(GetEncoding(Encode).GetBytes(key));
            if (maxLength > 0) Array.Resize<byte>(ref hash, maxLength);
            return hash;
        }
        /// <summary>
        /// Same resizing rule on a 16-byte MD5 digest. GetTripleDesLegacy passes 0 to keep all 16
        /// bytes.
        /// </summary>
        public static byte[] HashMD5(string key, int maxLength = 0, EncodingEnum Encode = EncodingEnum.UTF8)
        {
            byte[] hash = MD5.Create().ComputeHash(GetEncoding(Encode).GetBytes(key));
            if (maxLength > 0) Array.Resize<byte>(ref hash, maxLength);
            return hash;
        }
        #endregion[ Extra ]
        #endregion[ Backend ]

        #region [ Propertys ]

        /// <summary>
        /// Plaintext for ToAes and ToTripleDes, Base64 ciphertext for FromAes and FromTripleDes.
        /// </summary>
        public string Value { get; set; } = "";

        /// <summary>
        /// The instance methods below pass CBC and PKCS7 explicitly and do not read Mode or
        /// Padding.
        /// </summary>
        public CipherMode Mode { get; set; } = CipherMode.CBC;

        public PaddingMode Padding { get; set; } = PaddingMode.PKCS7;

        /// <summary>
        /// Hashed into the cipher key, so the same string must be used to decrypt.
        /// </summary>
        public string Key { get; set; } = "";

        /// <summary>Initialization vector - a safeguard against cyclical attacks</summary>
        public string IV { get; set; } = "";

        /// <summary>
        /// Any {error} in this text is replaced by the exception message when decryption fails.
        /// </summary>
        public string OnError { get; set; } = "!ERROR!";

        #endregion[ Propertys ]
        //============================== Constructors ==============================//
        #region [ Constructors ]
        public Encryption() { }

        /// <param name="Key">The key used for encryption / decryption. Must be the same to decrypt.</param>
        public Encryption(string Value, string Key, string IV, string Error = "!ERROR!")
        {
            // Error is stored as OnError for the instance From methods.
            this.Value = Value;
            this.Key = Key;
            this.IV = IV;
            OnError = Error;
        }
        #endregion[ Constructors ]
        //============================== Method Invokes ==============================//
        #region [ Method Invokes ]
        #region [ Key Auto-Generation Encode ]

        public string ToAes() => ToAes_String(Value, Key, IV, CipherMode.CBC, PaddingMode.PKCS7, EncodingEnum.UTF8);
        /// <summary>
        /// Relies on the static overload's defaults (CBC, PKCS7, UTF-8), which match what ToAes
        /// used. With the default empty IV property, AES hashes the empty string as the IV.
        /// </summary>
        public string FromAes() => FromAes(Value, Key, IV, OnError);


        /// <summary>
        /// Here an empty IV property makes GetTripleDes fall back to DefaultIV.
        /// </summary>
        public string ToTripleDes() => ToTripleDes_String(Value, Key, IV, CipherMode.CBC, PaddingMode.PKCS7, EncodingEnum.UTF8);
        /// <summary>
        /// Same defaults as ToTripleDes, so the pair round-trips. The legacy ECB retry also
        /// applies.
        /// </summary>
        public string FromTripleDes() => FromTripleDes(Value, Key, IV, OnError);
        #endregion[ Key Auto-Generation Encode ]



        #endregion[ Method Invokes ]
    }
}
