using System;
using System.Reflection;

using BrareNex.Common;
using BrareNex.Common.Data;
using BrareNex.Common.Extensions;

namespace BrareNex.DataServices.Attributes
{
    /// <summary>
    /// Maps a string property to a text column. NullValue is the property text that stands for a
    /// database null.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property, Inherited = true, AllowMultiple = false)]
    public class StrFieldAttribute : BaseFieldAttribute
    {
        public new string NullValue { get; set; } = "";
        public int MaxLength { get; set; } = 0;

        public StrFieldAttribute() : this("") { }
        public StrFieldAttribute(string FieldName, SqlStrType Type = SqlStrType.NVarChar)
        {
            this.FieldName = FieldName;
            this.DataType = (System.Data.SqlDbType)Type;
        }

        /// <summary>
        /// Processes the value to be saved in Database. 
        /// This should be overriden by Child classes that need to customize how values are read from the property.
        /// </summary>
        /// <param name="PropertyValue">The property value to be saved.</param>
        public override object GetValue(object PropertyValue)
        {
            // With AllowNull, both a null property and one whose text equals NullValue are saved
            // as DBNull. Any other value is saved as text cut to MaxLength, a null as NullValue.
            if (AllowNull && (PropertyValue.IsNull() || PropertyValue.ToString() == NullValue))
                return DBNull.Value;
            return (PropertyValue.IsNull() ? (NullValue ?? "") : PropertyValue.ToString()).MaxLength(MaxLength);
        }

        /// <summary>
        /// Processes the value that was loaded from Database. 
        /// This should be overriden by Child classes that need to customize how values are written to the property.
        /// </summary>
        public override void SetValue(object Target, PropertyInfo Property, object Value)
        {
            // A database null loads as NullValue, so saving and reloading a NullValue property
            // gives back NullValue.
            if (Value.IsNull()) Value = NullValue;
            base.SetValue(Target, Property, Value);
        }
    }
}
