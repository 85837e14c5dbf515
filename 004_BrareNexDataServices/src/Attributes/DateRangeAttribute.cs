using System;
using System.Data;
using System.Reflection;
using BrareNex.Common;
using BrareNex.Common.Extensions;
using BrareNex.Common.Data;

namespace BrareNex.DataServices.Attributes
{
    /// <summary>
    /// Used to decorate DateRange properties in a IRecord class, and map them to a pair of columns in a Database.
    /// Use SqlDateType to specify the type of field in database.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property, Inherited = true, AllowMultiple = false)]
    public class DateRangeAttribute : BaseRangeFieldAttribute
    {
        public bool IncludeTime { get; set; } = true;
        public DateRangeAttribute() { }
        /// <summary>
        /// By default the From column is required and the To column may be null, matching an
        /// open-ended range.
        /// </summary>
        public DateRangeAttribute(string FromFieldName, string ToFieldName,
                                    SqlDateType Type = SqlDateType.Date,
                                    bool IncludeTime = true,
                                    bool NullableFrom = false, bool NullableTo = true)
        {
            this.FromFieldName = FromFieldName;
            this.ToFieldName = ToFieldName;
            this.DataType = (SqlDbType)Type;
            this.IncludeTime = IncludeTime;
            this.FromAllowNull = NullableFrom;
            this.ToAllowNull = NullableTo;
        }

        /// <summary>
        /// Processes the value that was loaded from Database. 
        /// This should be overriden by Child classes that need to customize how values are written to the property.
        /// </summary>
        public override void SetValue(object Target, PropertyInfo Property, DataRow Row)
        {
            // When both column names are set and present in the row, DateRange reads the pair of
            // columns itself.
            if(!FromFieldName.IsEmpty() && !ToFieldName.IsEmpty() 
                && Row.Table.Columns.Contains(FromFieldName) && Row.Table.Columns.Contains(ToFieldName))
            {
                Property.SetValue(Target, new DateRange(Row, FromFieldName, ToFieldName));
                return;
            }
            
            // Otherwise From is read from FieldName, or from the property name when FieldName is
            // empty, and To from ToFieldName. With PreventErrorOnLoad, a missing column leaves
            // that end of the range null.
            string PropName = FieldName.OnEmpty(Property.Name);
            var tmp = new DateRange(null, null);
            if (!PreventErrorOnLoad || Row.Table.Columns.Contains(PropName)) tmp.From = Row[PropName].ToDateTime(null);
            if (!PreventErrorOnLoad || Row.Table.Columns.Contains(ToFieldName)) tmp.To = Row[ToFieldName].ToDateTime(null);
            Property.SetValue(Target, tmp);
        }

        /// <summary>
        /// This supplies the To column value. A null range or an empty To end is saved as DBNull.
        /// </summary>
        public override object GetToValue(object PropertyValue)
        {
            if (PropertyValue.IsNull()) return DBNull.Value;

            DateRange dr = (DateRange)PropertyValue;
            var D = dr.To;

            if (!D.HasValue) return DBNull.Value;
            return (IncludeTime) ? D.Value : D.Value.Time();
        }

        /// <summary>
        /// This supplies the From column value by the same rules as GetToValue.
        /// </summary>
        public override object GetValue(object PropertyValue)
        {
            if (PropertyValue.IsNull()) return DBNull.Value;

            DateRange dr = (DateRange)PropertyValue;
            var D = dr.From;

            if (!D.HasValue) return DBNull.Value;
            return (IncludeTime) ? D.Value : D.Value.Time();
        }
    }
}
