using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlTypes;
using System.Linq;

namespace BrareNex.Common.Extensions
{
    /// <summary>
    /// Null handling and comparison of any value. Each is an extension, so both ObjectsExt.X(o, ...) and o.X(...) bind.
    /// </summary>
    public static class ObjectsExt
    {
        /// <summary>True for null and DBNull.</summary>
        public static bool IsNull(this object Value) => Value == null || Value is DBNull;

        /// <summary>The value, or Default when it is null or DBNull.</summary>
        public static T OnNull<T>(this T Value, T Default) => IsNull(Value) ? Default : Value;

        /// <summary>True when the value equals one of the given values.</summary>
        public static bool IsIn<T>(this T Value, params T[] Values) => Values != null && Values.Contains(Value);

        /// <summary>Replacement when the value equals Match, else the value.</summary>
        public static T OnReplaceWith<T>(this T Value, T Match, T Replacement) => EqualityComparer<T>.Default.Equals(Value, Match) ? Replacement : Value;

        /// <summary>True when the value is a date or text that reads as one.</summary>
        public static bool IsDateTime(this object Value) => Value is DateTime || Value is DateTimeOffset || (Value is string && dbx.ToDateTime(Value).HasValue);

        /// <summary>The public properties of an (anonymous) object as names and values; a dictionary is copied.</summary>
        public static Dictionary<string, object> ToDictionaryObj(this object Value)
        {
            if (Value == null) return new Dictionary<string, object>();
            if (Value is IDictionary<string, object> dict) return new Dictionary<string, object>(dict);
            return Value.GetType().GetProperties().Where(p => p.CanRead && p.GetIndexParameters().Length == 0)
                .ToDictionary(p => p.Name, p => p.GetValue(Value));
        }

        /// <summary>The value converted to the .NET type of the SQL type; null and DBNull give DBNull.</summary>
        public static object CastToSqlValue(this object Value, SqlDbType DataType)
        {
            if (IsNull(Value)) return DBNull.Value;
            Type type = DataType.ToSystemType();
            if (type == typeof(object) || type.IsInstanceOfType(Value)) return Value;
            if (type == typeof(bool)) return dbx.ToBool(Value);
            if (type == typeof(DateTime)) return (object)dbx.ToDateTime(Value) ?? DBNull.Value;
            if (type == typeof(Guid)) return new Guid(Value.ToString());
            return Convert.ChangeType(Value, type, System.Globalization.CultureInfo.InvariantCulture);
        }

        /// <summary>A deep copy of a serializable object.</summary>
        public static T Clone_<T>(this T Value) => Compressor.Copy(Value);
    }
}
