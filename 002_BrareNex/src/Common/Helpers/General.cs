/*
 * Builds a random string of the requested length from a pool of characters chosen by flags plus
 * any extra characters, picking each one with a cryptographic random number generator.
 */
using System;
using System.Security.Cryptography;

namespace BrareNex.Common.Helpers
{
    public static class General
    {
        public static string RandomCharacters(int Length, bool Upper = true, bool Lower = true, bool Numbers = true,
            bool Special = false, string OtherChars = "")
        {
            string bt = OtherChars;

            if (Upper)
            {
                bt += "ABCDEFGHIJKLMNOPQRSTUVWXYZ";
            }

            if (Lower)
            {
                bt += "ABCDEFGHIJKLMNOPQRSTUVWXYZ".ToLower();
            }

            if (Numbers)
            {
                bt += "0123456789";
            }

            if (Special)
            {
                bt += "`~!@#$%^&*()-=_+,.<>/?|\\\t;\'\":[]{} ";
            }

            var buf = new char[Length];

            using (var rnd = RandomNumberGenerator.Create())
            {
                var data = new byte[4];

                for (var i = 0; i <= Length - 1; i++)
                {
                    rnd.GetBytes(data);
                    // Four random bytes become an unsigned value whose remainder picks the index,
                    // so with 62 pool characters a value of 100 picks index 38; an empty pool
                    // divides by zero.
                    buf[i] = bt[(int)(BitConverter.ToUInt32(data, 0) % (uint)bt.Length)];
                }
            }

            return new string(buf);
        }
    }
}
