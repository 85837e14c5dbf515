using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;

namespace BrareNex.Common.Extensions
{
    /// <summary>
    /// Text functions. Each is an extension, so both StringExt.X(s, ...) and s.X(...) bind.
    /// IsEmpty(string) is a plain static, so that "using static StringExt" callers can write IsEmpty(x);
    /// its extension form lives on object (IsEmpty(this object)).
    /// </summary>
    public static class StringExt
    {
        /// <summary>True for null, "" or blank text.</summary>
        public static bool IsEmpty(string Text) => string.IsNullOrWhiteSpace(Text);

        /// <summary>True for null, DBNull, or a value whose text is blank.</summary>
        public static bool IsEmpty(this object Value) => Value == null || Value is DBNull || string.IsNullOrWhiteSpace(Value.ToString());

        public static bool IsNotEmpty(this string Text) => !IsEmpty(Text);

        /// <summary>The text, or Default when it is empty.</summary>
        public static string OnEmpty(this string Text, string Default) => IsEmpty(Text) ? Default : Text;

        /// <summary>True when the text contains any of the given parts.</summary>
        public static bool ContainsAny(this string Text, params string[] Parts) =>
            Text != null && Parts != null && Parts.Any(p => !string.IsNullOrEmpty(p) && Text.Contains(p));

        /// <summary>The text with Start put in front, unless it already starts with it.</summary>
        public static string StartsWithAdd(this string Text, string Start) => (Text ?? "").StartsWith(Start) ? Text : Start + Text;

        /// <summary>The text with End appended, unless it already ends with it.</summary>
        public static string EndsWithAdd(this string Text, string End) => (Text ?? "").EndsWith(End) ? Text : Text + End;

        /// <summary>The text without End at its end (when it is there, ignoring case).</summary>
        public static string EndsWithRemove(this string Text, string End) =>
            Text != null && End.Length > 0 && Text.EndsWith(End, StringComparison.OrdinalIgnoreCase) ? Text.Substring(0, Text.Length - End.Length) : Text;

        /// <summary>The text cut to at most Length characters; 0 or less means no limit.</summary>
        public static string MaxLength(this string Text, int Length) =>
            Text != null && Length > 0 && Text.Length > Length ? Text.Substring(0, Length) : Text;

        /// <summary>Replaces Find by Replacement, ignoring case.</summary>
        public static string ReplaceInv(this string Text, string Find, string Replacement) =>
            Text == null || string.IsNullOrEmpty(Find) ? Text : Regex.Replace(Text, Regex.Escape(Find), (Replacement ?? "").Replace("$", "$$"), RegexOptions.IgnoreCase);

        /// <summary>True when the text is a whole number.</summary>
        public static bool IsInteger(this string Text) => long.TryParse((Text ?? "").Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out _);

        /// <summary>The enum member named by the text (ignoring case), or Default.</summary>
        public static T ToEnum<T>(this string Text, T Default) where T : struct
        {
            T value;
            return !IsEmpty(Text) && Enum.TryParse(Text.Trim(), true, out value) ? value : Default;
        }

        /// <summary>The date in the text, read with Format when one is given; OnError when there is none.</summary>
        public static DateTime? ToDateTime(this string Text, string Format = "", DateTime? OnError = null)
        {
            DateTime value;
            if (IsEmpty(Text)) return OnError;
            if (!IsEmpty(Format))
                return DateTime.TryParseExact(Text.Trim(), Format, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, out value) ? value : OnError;
            if (DateTime.TryParse(Text, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, out value)
                || DateTime.TryParse(Text, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, out value))
                return value;
            return OnError;
        }

        /// <summary>Splits the text at Separator and converts each non-blank part to T.</summary>
        public static List<T> SplitToList<T>(this string Text, string Separator) =>
            (Text ?? "").Split(new[] { Separator }, StringSplitOptions.RemoveEmptyEntries).Where(p => !IsEmpty(p))
                .Select(p => (T)Convert.ChangeType(p.Trim(), typeof(T), CultureInfo.InvariantCulture)).ToList();

        /// <summary>
        /// Joins the items with Separator; OnEmpty is returned for an empty list. Each item gets ItemPrefix and
        /// ItemSuffix, after TrimStart / TrimEnd are taken off it when it has them (so "*.jpg" and "jpg" both
        /// give "*.jpg" with prefix and TrimStart "*.").
        /// </summary>
        public static string ToString<T>(this IEnumerable<T> Items, string Separator, string OnEmpty = "", string ItemPrefix = "", string ItemSuffix = "", string TrimStart = "", string TrimEnd = "")
        {
            if (Items == null) return OnEmpty;
            var parts = new List<string>();
            foreach (T item in Items)
            {
                string text = item == null ? "" : item.ToString();
                if (!string.IsNullOrEmpty(TrimStart) && text.StartsWith(TrimStart)) text = text.Substring(TrimStart.Length);
                if (!string.IsNullOrEmpty(TrimEnd)) text = text.EndsWithRemove(TrimEnd);
                parts.Add(ItemPrefix + text + ItemSuffix);
            }
            return parts.Count == 0 ? OnEmpty : string.Join(Separator, parts);
        }

        /// <summary>TripleDES of the text with Key and IV, as Base64 (through Encryption).</summary>
        public static string ToTripleDes(this string Text, string Key, string IV = Encryption.DefaultIV) =>
            Encryption.ToTripleDes_String(Text, Key, IV);

        /// <summary>Decrypts TripleDES Base64 text with Key and IV; OnError when that fails.</summary>
        public static string FromTripleDes(this string Text, string Key, string OnError = "!ERROR!", string IV = Encryption.DefaultIV) =>
            Encryption.FromTripleDes(Text, Key, IV, OnError);
    }
}
