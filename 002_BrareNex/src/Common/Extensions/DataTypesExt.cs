/*
 * Converts and shifts dates and translates between SqlDbType values, .NET types and SQL comparison
 * operators, with no shared state between the methods. The type tests group SqlDbType members, and
 * IsNumeric builds on IsDecimal. ToSystemType and ToSqlDbType are close to inverse but not exact:
 * Money goes to decimal and comes back as Decimal, char comes back as NVarChar, and every date
 * kind comes back as DateTime.
 */
using System;
using System.Data;
using BrareNex.Common.Data;

namespace BrareNex.Common.Extensions
{
    /// <summary>
    /// Dates and SQL data types. Each is an extension, so both DataTypesExt.X(v, ...) and v.X(...) bind.
    /// </summary>
    public static class DataTypesExt
    {
        /// <summary>The date at midnight.</summary>
        public static DateTime DateOnly(this DateTime Value) => Value.Date;

        /// <summary>The same day at the given time; Time() gives midnight.</summary>
        public static DateTime Time(this DateTime Value, int Hour = 0, int Minute = 0, int Second = 0) => Value.Date.Add(new TimeSpan(Hour, Minute, Second));

        /// <summary>Adds Nr times Part to the date; null stays null.</summary>
        public static DateTime? Add(this DateTime? Value, int Nr, DatePartEnum Part)
        {
            // A missing date stays missing, so callers can chain Add without checking for null
            // first.
            if (!Value.HasValue) return null;
            DateTime d = Value.Value;
            switch (Part)
            {
                case DatePartEnum.year: return d.AddYears(Nr);
                // AddMonths clamps to the last day of the target month, so 31 January plus 1 month
                // gives the end of February.
                case DatePartEnum.month: return d.AddMonths(Nr);
                // A week is counted as seven days, so Nr = 2 adds 14 days, and a negative Nr moves
                // the date back.
                case DatePartEnum.week: return d.AddDays(7 * Nr);
                case DatePartEnum.day: return d.AddDays(Nr);
                case DatePartEnum.hour: return d.AddHours(Nr);
                case DatePartEnum.minute: return d.AddMinutes(Nr);
                case DatePartEnum.second: return d.AddSeconds(Nr);
                // A part with no case here leaves the date unchanged instead of throwing.
                default: return d;
            }
        }

        /// <summary>DBNull for no date, else the date (without its time when DateOnly).</summary>
        public static object ToSqlValue(this DateTime? Value, bool DateOnly = false)
        {
            // DBNull is what ADO.NET uses for SQL NULL.
            if (!Value.HasValue) return DBNull.Value;
            // With DateOnly, the time is dropped, so 14:30 on a day becomes midnight of that day.
            return DateOnly ? Value.Value.Date : Value.Value;
        }

        /// <summary>The date in Format, or OnNull when there is none.</summary>
        public static string ToString(this DateTime? Value, string Format, string OnNull) => Value.HasValue ? Value.Value.ToString(Format) : OnNull;

        /// <summary>
        /// Time is not counted here because it holds a time of day, not a date; ToSystemType maps
        /// it to TimeSpan.
        /// </summary>
        public static bool IsDateTime(this SqlDbType Type) =>
            Type == SqlDbType.DateTime || Type == SqlDbType.Date || Type == SqlDbType.DateTime2 || Type == SqlDbType.SmallDateTime || Type == SqlDbType.DateTimeOffset;

        /// <summary>
        /// Xml counts as text, so it is handled like the character types.
        /// </summary>
        public static bool IsString(this SqlDbType Type) =>
            Type == SqlDbType.VarChar || Type == SqlDbType.NVarChar || Type == SqlDbType.Char || Type == SqlDbType.NChar
            || Type == SqlDbType.Text || Type == SqlDbType.NText || Type == SqlDbType.Xml;

        /// <summary>
        /// This covers every numeric type that is not whole, including the binary floating types
        /// Float and Real.
        /// </summary>
        public static bool IsDecimal(this SqlDbType Type) =>
            Type == SqlDbType.Decimal || Type == SqlDbType.Float || Type == SqlDbType.Real || Type == SqlDbType.Money || Type == SqlDbType.SmallMoney;

        /// <summary>Whole and decimal number types (Bit is not a number here).</summary>
        public static bool IsNumeric(this SqlDbType Type) =>
            Type == SqlDbType.TinyInt || Type == SqlDbType.SmallInt || Type == SqlDbType.Int || Type == SqlDbType.BigInt || IsDecimal(Type);

        /// <summary>The .NET type that holds values of the SQL type.</summary>
        public static Type ToSystemType(this SqlDbType Type)
        {
            // Any member without a case, including the text types and Xml, falls through to
            // string.
            switch (Type)
            {
                case SqlDbType.Bit: return typeof(bool);
                case SqlDbType.TinyInt: return typeof(byte);
                case SqlDbType.SmallInt: return typeof(short);
                case SqlDbType.Int: return typeof(int);
                case SqlDbType.BigInt: return typeof(long);
                // Money and SmallMoney share decimal with Decimal, so mapping back with
                // ToSqlDbType gives Decimal for all three.
                case SqlDbType.Decimal: case SqlDbType.Money: case SqlDbType.SmallMoney: return typeof(decimal);
                case SqlDbType.Float: return typeof(double);
                case SqlDbType.Real: return typeof(float);
                case SqlDbType.Date: case SqlDbType.DateTime: case SqlDbType.DateTime2: case SqlDbType.SmallDateTime: return typeof(DateTime);
                case SqlDbType.DateTimeOffset: return typeof(DateTimeOffset);
                case SqlDbType.Time: return typeof(TimeSpan);
                case SqlDbType.UniqueIdentifier: return typeof(Guid);
                // Timestamp values are row version bytes, so they share byte[] with the binary
                // types.
                case SqlDbType.Binary: case SqlDbType.VarBinary: case SqlDbType.Image: case SqlDbType.Timestamp: return typeof(byte[]);
                case SqlDbType.Variant: return typeof(object);
                default: return typeof(string);
            }
        }

        /// <summary>The SQL type for a .NET type; OnUnknown for types with none.</summary>
        public static SqlDbType ToSqlDbType(this Type Type, SqlDbType OnUnknown = SqlDbType.Variant)
        {
            // Nullable types are unwrapped first, so int? maps to Int rather than to OnUnknown.
            Type = Nullable.GetUnderlyingType(Type) ?? Type;
            // A char is sent as one-character NVarChar text, and ToSystemType maps NVarChar back
            // to string, not char.
            if (Type == typeof(string) || Type == typeof(char)) return SqlDbType.NVarChar;
            if (Type == typeof(bool)) return SqlDbType.Bit;
            if (Type == typeof(byte)) return SqlDbType.TinyInt;
            if (Type == typeof(short)) return SqlDbType.SmallInt;
            if (Type == typeof(int)) return SqlDbType.Int;
            if (Type == typeof(long)) return SqlDbType.BigInt;
            if (Type == typeof(decimal)) return SqlDbType.Decimal;
            if (Type == typeof(double)) return SqlDbType.Float;
            if (Type == typeof(float)) return SqlDbType.Real;
            // Every DateTime maps to DateTime, never to Date or DateTime2, whatever column it came
            // from.
            if (Type == typeof(DateTime)) return SqlDbType.DateTime;
            if (Type == typeof(DateTimeOffset)) return SqlDbType.DateTimeOffset;
            if (Type == typeof(TimeSpan)) return SqlDbType.Time;
            if (Type == typeof(Guid)) return SqlDbType.UniqueIdentifier;
            if (Type == typeof(byte[])) return SqlDbType.VarBinary;
            // The default OnUnknown, Variant, maps back to object through ToSystemType.
            return OnUnknown;
        }

        /// <summary>The SQL comparison for the operator.</summary>
        public static string ToSqlOperator(this CompareOperatorEnum Operator)
        {
            // Equal and any member without a case fall through to "=".
            switch (Operator)
            {
                case CompareOperatorEnum.Like: return "LIKE";
                case CompareOperatorEnum.In: return "IN";
                case CompareOperatorEnum.Greater_Equal: return ">=";
                case CompareOperatorEnum.Less_Equal: return "<=";
                case CompareOperatorEnum.Greater_Than: return ">";
                case CompareOperatorEnum.Less_Than: return "<";
                // Only the keyword is returned, so the caller must write both bounds of BETWEEN
                // and the list of IN.
                case CompareOperatorEnum.Between: return "BETWEEN";
                case CompareOperatorEnum.Not_Equal: return "<>";
                default: return "=";
            }
        }
    }
}
