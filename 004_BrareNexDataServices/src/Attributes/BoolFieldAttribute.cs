using System;
using System.Reflection;

using BrareNex.Common;
using BrareNex.Common.Extensions;
using BrareNex.Common.Data;

namespace BrareNex.DataServices.Attributes
{
    /// <summary>
    /// Used to decorate bool properties in a IRecord class, and map them to table columns in a Database.
    /// Use SqlIntType to specify the type of field in database.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property, Inherited = true, AllowMultiple = false)]
    public class BoolFieldAttribute : BaseFieldAttribute
    {
        public BoolFieldAttribute() : this("") { }
        public BoolFieldAttribute(string FieldName, SqlIntType Type = SqlIntType.TinyInt)
        {
            this.FieldName = FieldName;
            this.DataType = (System.Data.SqlDbType)Type;
        }

        /// <summary>
        /// These are the values written for true and false. The defaults 1 and 0 suit the default
        /// TinyInt column type.
        /// </summary>
        public object TrueValue { get; set; } = 1;
        public object FalseValue { get; set; } = 0;

        /// <summary>
        /// Processes the value to be saved in Database. 
        /// This should be overriden by Child classes that need to customize how values are read from the property.
        /// </summary>
        /// <param name="PropertyValue">The property value to be saved.</param>
        public override object GetValue(object PropertyValue)
        {
            // This never saves DBNull: a value that does not convert to true, including null, is
            // saved as FalseValue.
            return PropertyValue.ToBool() ? TrueValue : FalseValue;
        }

        /// <summary>
        /// Processes the value that was loaded from Database. 
        /// This should be overriden by Child classes that need to customize how values are written to the property.
        /// </summary>
        public override void SetValue(object Target, PropertyInfo Property, object Value)
        {
            // A database null loads as false, and a LookupValue is read through its ID. Either way
            // the property always receives a bool.
            if (Value.IsNull())
                Value = false;
            else if (Value is LookupValue)
                Value = ((LookupValue)Value).ID.ToBool();
            base.SetValue(Target, Property, Value.ToBool());
        }
    }
}
