using System;
using System.Reflection;
using System.Data;

using BrareNex.Common;
using BrareNex.Common.Data;
using BrareNex.Common.Extensions;

namespace BrareNex.DataServices.Attributes
{
    /// <summary>
    /// Used to decorate LookupValue properties in a IRecord class, and map them to table columns in a Database.
    /// The ID is read from the field named by "FieldName" and the text from the field named by "TextFieldName".
    /// Use SqlIntType to specify the type of field in database.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property, Inherited = true, AllowMultiple = false)]
    public class LookupFieldAttribute : BaseFieldAttribute
    {
        /// <summary>
        /// NullValue is the ID that stands for no selection. With AllowNull, a LookupValue with
        /// this ID is saved as DBNull.
        /// </summary>
        public new int NullValue { get; set; } = -1;
        public string NullText { get; set; } = "";
        public string TextFieldName { get; set; } = "";

        public LookupFieldAttribute(string IdFieldName, string TextFieldName, SqlIntType IdType = SqlIntType.Int)
        {
            this.FieldName = IdFieldName;
            this.TextFieldName = TextFieldName;
            this.DataType = (SqlDbType)IdType;
        }

        /// <summary>
        /// Processes the value to be saved in Database. 
        /// This should be overriden by Child classes that need to customize how values are read from the property.
        /// </summary>
        /// <param name="PropertyValue">The property value to be saved.</param>
        public override object GetValue(object PropertyValue)
        {
            LookupValue lv = (LookupValue)PropertyValue;
            // Only the ID is saved; the text column is never written back.
            if (PropertyValue.IsNull() || (AllowNull && lv.ID == NullValue)) return DBNull.Value;
            return lv.ID;
        }

        /// <summary>
        /// Processes the value that was loaded from Database. 
        /// This should be overriden by Child classes that need to customize how values are written to the property.
        /// </summary>
        public override void SetValue(object Target, PropertyInfo Property, DataRow Row)
        {
            string Text = TextFieldName;

            // With PreventErrorOnLoad, a missing ID column leaves the property unchanged, and a
            // missing text column loads the ID without text.
            if (PreventErrorOnLoad && !Row.Table.Columns.Contains(FieldName)) return;
            if (PreventErrorOnLoad && !Row.Table.Columns.Contains(Text)) Text = "";

            SetValue(Target, Property, new LookupValue(Row, FieldName, Text
                            , NullValue, NullText));
        }

        /// <summary>
        /// Processes the value that was loaded from Database. 
        /// This should be overriden by Child classes that need to customize how values are written to the property.
        /// </summary>
        public override void SetValue(object Target, PropertyInfo Property, Object Value)
        {
            // A plain integer becomes a LookupValue with empty text. Other values, such as a
            // LookupValue, pass through unchanged.
            if (Value.IsNull()) Value = null;
            else if (Value is int || Value is short || Value is byte || Value is long)
                Value = new LookupValue(Value.ToInt(0), "");

            base.SetValue(Target, Property, Value);
        }
    }
}
