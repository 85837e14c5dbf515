using System;
using System.Data;
using System.Globalization;

namespace BrareNex.Common.Extensions
{
    /// <summary>
    /// Conversion of database values (null, DBNull, numbers, bools and text) to typed values. Each is an
    /// extension, so both dbx.X(o, ...) and o.X(...) bind. OnNull is returned for null, DBNull and values
    /// that don't convert, unless ExceptionOnError asks for the conversion error.
    /// </summary>
    public static class dbx
    {
        private static bool TryDecimal(object Value, out decimal Result)
        {
            Result = 0;
            switch (Value)
            {
                case null: case DBNull _: return false;
                case bool b: Result = b ? 1 : 0; return true;
                case string s:
                    return decimal.TryParse(s.Trim(), NumberStyles.Any, CultureInfo.InvariantCulture, out Result)
                        || decimal.TryParse(s.Trim(), NumberStyles.Any, CultureInfo.CurrentCulture, out Result);
                case DateTime _: case char _: return false;
                case IConvertible c:
                    try { Result = c.ToDecimal(CultureInfo.InvariantCulture); return true; }
                    catch (Exception) { return false; }
                default: return false;
            }
        }

        private static T Number<T>(object Value, T OnNull, bool ExceptionOnError, Func<decimal, T> Convert)
        {
            if (Value == null || Value is DBNull) return OnNull;
            try
            {
                if (TryDecimal(Value, out decimal d)) return Convert(d);
                if (ExceptionOnError) throw new FormatException($"'{Value}' is not a number.");
            }
            catch (OverflowException) when (!ExceptionOnError) { }
            return OnNull;
        }

        public static int ToInt(this object Value, int OnNull = 0, bool ExceptionOnError = false) =>
            Number(Value, OnNull, ExceptionOnError, d => Convert.ToInt32(d));

        public static short ToInt16(this object Value, short OnNull = 0, bool ExceptionOnError = false) =>
            Number(Value, OnNull, ExceptionOnError, d => Convert.ToInt16(d));

        public static long ToInt64(this object Value, long OnNull = 0, bool ExceptionOnError = false) =>
            Number(Value, OnNull, ExceptionOnError, d => Convert.ToInt64(d));

        public static decimal ToDecimal(this object Value, decimal OnNull = 0) => Number(Value, OnNull, false, d => d);

        public static double ToDouble(this object Value, double OnNull = 0)
        {
            if (Value is double dbl) return dbl;
            if (Value is float f) return f;
            return Number(Value, OnNull, false, d => (double)d);
        }

        /// <summary>bool as it is; numbers: not 0; text: True/False, Y/Yes/N/No or a number; else OnNull.</summary>
        public static bool ToBool(this object Value, bool OnNull = false)
        {
            if (Value is bool b) return b;
            if (Value is string s)
            {
                s = s.Trim().ToLowerInvariant();
                if (s == "true" || s == "y" || s == "yes") return true;
                if (s == "false" || s == "n" || s == "no") return false;
            }
            return TryDecimal(Value, out decimal d) ? d != 0 : OnNull;
        }

        /// <summary>The date held by the value or read from its text; OnNull otherwise.</summary>
        public static DateTime? ToDateTime(this object Value, DateTime? OnNull = null)
        {
            switch (Value)
            {
                case DateTime dt: return dt;
                case DateTimeOffset dto: return dto.DateTime;
                case string s: return s.ToDateTime("", OnNull);
                default: return OnNull;
            }
        }

        /// <summary>
        /// Fills the tags of Template from the row: [Field], [Field|:format] and [Field|:format,default] (the
        /// separators as given). A template without "[" that names a column gives that column's text. A tag whose
        /// field is null gives its default; a tag whose field is missing gives its default when
        /// OnFieldNotFound_SetDefault, else it stays as it is.
        /// </summary>
        public static string GetValue(this DataRow Row, string Template, bool OnFieldNotFound_SetDefault = true, string DefaultValueSep = ",", string FormatSep = "|:")
        {
            if (Template == null) return "";
            if (!Template.Contains("[") && Row != null && Row.Table.Columns.Contains(Template))
                return Row[Template].OnNull("").ToString();

            var result = new System.Text.StringBuilder();
            int pos = 0;
            while (pos < Template.Length)
            {
                int start = Template.IndexOf('[', pos);
                int end = start < 0 ? -1 : Template.IndexOf(']', start);
                if (end < 0) { result.Append(Template.Substring(pos)); break; }
                result.Append(Template, pos, start - pos);
                string tag = Template.Substring(start + 1, end - start - 1);
                string[] parts = tag.Split(new[] { FormatSep, DefaultValueSep }, StringSplitOptions.None);
                string format = tag.Contains(FormatSep) ? parts[1] : "";
                string dflt = tag.Contains(DefaultValueSep) ? parts[parts.Length - 1] : "";
                string text;
                if (Row == null || !Row.Table.Columns.Contains(parts[0]))
                    text = OnFieldNotFound_SetDefault ? dflt : "[" + tag + "]";
                else if (Row[parts[0]] is DBNull)
                    text = dflt;
                else if (format != "" && Row[parts[0]] is IFormattable f)
                    text = f.ToString(format, CultureInfo.CurrentCulture);
                else
                    text = Row[parts[0]].ToString();
                result.Append(text);
                pos = end + 1;
            }
            return result.ToString();
        }
    }
}
