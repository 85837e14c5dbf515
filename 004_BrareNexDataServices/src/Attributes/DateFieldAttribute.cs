using System;
using System.Reflection;
using BrareNex.Common.Extensions;
using BrareNex.Common.Data;
using BrareNex.Libraries;

namespace BrareNex.DataServices.Attributes
{
    /// <summary>
    /// Used to decorate DateTime, DateTime_Nullable or nullable DateTime properties in a IRecord class, and map them to columns in a Database.
    /// Use SqlDateType to specify the type of field in database.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property, Inherited = true, AllowMultiple = false)]
    public class DateFieldAttribute : BaseFieldAttribute
    {
        public bool IncludeTime { get; set; } = true;

        public DateFieldAttribute() : this("") { }
        public DateFieldAttribute(string FieldName, SqlDateType Type = SqlDateType.Date, bool IncludeTime = true)
        {
            this.FieldName = FieldName;
            this.DataType = (System.Data.SqlDbType)Type;
            this.IncludeTime = IncludeTime;
        }

        /// <summary>
        /// Processes the value to be saved in Database. 
        /// This should be overriden by Child classes that need to customize how values are read from the property.
        /// </summary>
        /// <param name="PropertyValue">The property value to be saved.</param>
        public override object GetValue(object PropertyValue)
        {
            // This is the fallback when a nullable value is empty but AllowNull is off: today's
            // date is saved in place of a null.
            DateTime D = DateTime.Today;
            
            if (PropertyValue.IsNull()) return DBNull.Value;

            // The checks compare exact runtime types. A value of any other type is saved as
            // DBNull.
            if (PropertyValue.GetType() == typeof(DateTime?))
            {
                DateTime? dt = (DateTime?)PropertyValue;
                if (AllowNull && !dt.HasValue) return DBNull.Value;
                if (dt.HasValue) D = dt.Value;
            }
            else if (PropertyValue.GetType() == typeof(DateTime_Nullable))
            {
                DateTime_Nullable dt = (DateTime_Nullable)PropertyValue;
                if (AllowNull && dt.IsNull) return DBNull.Value;
                if (!dt.IsNull) D = dt.Value;
            }
            else if (PropertyValue.GetType() == typeof(DateTime))
                D = (DateTime)PropertyValue;
            else
                return DBNull.Value;

            if (!IncludeTime) return D.Time();
            return D;
        }

        /// <summary>
        /// Processes the value that was loaded from Database. 
        /// This should be overriden by Child classes that need to customize how values are written to the property.
        /// </summary>
        public override void SetValue(object Target, PropertyInfo Property, object Value)
        {
            // The load follows the property's declared type. DateTime? gets null,
            // DateTime_Nullable gets its null date, and any other type receives the converted
            // value when it is not null.
            if(Property.PropertyType == typeof(DateTime?)) {
                if (Value.IsNull()) Value = null;
                else Value = Value.ToDateTime();

            } else if(Property.PropertyType == typeof(DateTime_Nullable)) {
                if (Value.IsNull()) Value = DateTime_Nullable.GetNullDate();
                else Value = new DateTime_Nullable(Value);                
            }
            else if(!Value.IsNull()) Value = Value.ToDateTime();

            base.SetValue(Target, Property, Value);
        }
    }
}
