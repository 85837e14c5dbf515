/*
 * Compares strings ignoring case and surrounding whitespace, hashing the same lowered and trimmed
 * form so that equal strings hash alike.
 */
using System;
using System.Collections.Generic;

namespace BrareNex.Common.Helpers
{
    [Serializable]
    public class InsensitiveEqualityComparer : IEqualityComparer<string>
    {
        public bool Equals(string x, string y)
        {
            return x.ToLower().Trim() == y.ToLower().Trim();
        }

        public int GetHashCode(string obj)
        {
            return obj.ToLower().Trim().GetHashCode();
        }
    }
}
