using System;
using System.Data;
using System.Reflection;
using BrareNex.Common;
using BrareNex.Common.Data;
using BrareNex.Common.Extensions;
using BrareNex.Libraries;

namespace BrareNex.DataServices.Attributes
{
    /// <summary>
    /// Marks a property with record data.
    /// </summary>
    /// <seealso cref="System.Attribute" />
    [AttributeUsage(AttributeTargets.Property, Inherited = true, AllowMultiple = false)]
    public abstract class BaseFieldAttribute : Attribute
    {
        protected BaseFieldAttribute() { }

        /// <summary>
        /// Gets or sets the name of the field.
        /// </summary>
        /// <value>
        /// The name of the field.
        /// </value>
        public string FieldName { get; set; } = "";
        /// <summary>
        /// Gets or sets the text.
        /// </summary>
        /// <value>
        /// The text.
        /// </value>
        public string Text { get; set; } = "";
        /// <summary>
        /// Gets or sets the type of the data.
        /// </summary>
        /// <value>
        /// The type of the data.
        /// </value>
        public SqlDbType DataType { get; set; } = SqlDbType.VarChar;
        /// <summary>
        /// Gets or sets a value indicating whether [allow null].
        /// </summary>
        /// <value>
        ///   <c>true</c> if [allow null]; otherwise, <c>false</c>.
        /// </value>
        public bool AllowNull { get; set; } = false;
        /// <summary>
        /// Gets a value indicating whether this instance is range field.
        /// </summary>
        /// <value>
        ///   <c>true</c> if this instance is range field; otherwise, <c>false</c>.
        /// </value>
        public virtual bool IsRangeField { get { return false; } }
        /// <summary>
        /// Gets or sets a value indicating whether [save].
        /// </summary>
        /// <value>
        ///   <c>true</c> if [save]; otherwise, <c>false</c>.
        /// </value>
        public bool Save { get; set; } = false;
        /// <summary>
        /// Gets or sets a value indicating whether to [save on new only].
        /// </summary>
        /// <value>
        /// <c>true</c> if [save on new only]; otherwise, <c>false</c>.
        /// </value>
        public bool SaveOnNewOnly { get; set; } = false;
        /// <summary>
        /// When this is true, loading from a row that lacks the column leaves the property
        /// untouched instead of failing on the missing column.
        /// </summary>
        public bool PreventErrorOnLoad = false;

        /// <summary>
        /// Gets the value.
        /// </summary>
        /// <param name="PropertyValue">The property value.</param>
        /// <returns></returns>
        public abstract object GetValue(object PropertyValue);

        /// <summary>
        /// Sets the value.
        /// </summary>
        /// <param name="Property">The property.</param>
        /// <param name="Row">The row.</param>
        public virtual void SetValue(object Target, PropertyInfo Property, DataRow Row)
        {
            // An empty FieldName falls back to the property name as the column name.
            string fldName = FieldName.OnEmpty(Property.Name);
            if (PreventErrorOnLoad && !Row.Table.Columns.Contains(fldName)) return;
            SetValue(Target, Property, Row[fldName]);
        }
        /// <summary>
        /// Sets the value.
        /// </summary>
        /// <param name="Property">The property.</param>
        /// <param name="Value">The value.</param>
        public virtual void SetValue(object Target, PropertyInfo Property, object Value)
        {
            Property.SetValue(Target, Value);
        }
        /// <summary>
        /// Gets a value indicating whether [allow export].
        /// </summary>
        /// <value>
        ///   <c>true</c> if [allow export]; otherwise, <c>false</c>.
        /// </value>
        public bool AllowExport { get; set; } = true;
    }

    /// <summary>
    /// Marks a property with record data.
    /// </summary>
    /// <seealso cref="System.Attribute" />
    [AttributeUsage(AttributeTargets.Property, Inherited = true, AllowMultiple = false)]
    public abstract class BaseRangeFieldAttribute : BaseFieldAttribute
    {
        protected BaseRangeFieldAttribute() { }

        /// <summary>
        /// Gets a value indicating whether this instance is range field.
        /// </summary>
        /// <value>
        ///   <c>true</c> if [is range field]; otherwise, <c>false</c>.
        /// </value>
        public override bool IsRangeField { get => true; }
        /// <summary>
        /// Gets or sets the name of the field.
        /// </summary>
        /// <value>
        /// The name of the field.
        /// </value>
        public string FromFieldName { get { return FieldName; } set { FieldName = value; } }
        /// <summary>
        /// Gets or sets the name of the field.
        /// </summary>
        /// <value>
        /// The name of the field.
        /// </value>
        public string ToFieldName { get; set; } = "";
        /// <summary>
        /// Gets or sets a value indicating whether [allow null].
        /// </summary>
        /// <value>
        ///   <c>true</c> if [allow null]; otherwise, <c>false</c>.
        /// </value>
        public bool FromAllowNull { get { return AllowNull; } set { AllowNull = value; } }
        /// <summary>
        /// Gets or sets a value indicating whether [allow null].
        /// </summary>
        /// <value>
        ///   <c>true</c> if [allow null]; otherwise, <c>false</c>.
        /// </value>
        public bool ToAllowNull { get; set; } = true;

        /// <summary>
        /// A range stores its From value through the normal GetValue conversion. The To value is
        /// DBNull unless a subclass overrides GetToValue.
        /// </summary>
        public virtual object GetFromValue(object PropertyValue)
        {
            return GetValue(PropertyValue);
        }
        public virtual object GetToValue(object PropertyValue)
        {
            return DBNull.Value;
        }
    }

    [AttributeUsage(AttributeTargets.Property, Inherited = true, AllowMultiple = false)]
    public class IntFieldAttribute : BaseFieldAttribute
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="IntFieldAttribute"/> class.
        /// </summary>
        public IntFieldAttribute()
        {
            DataType = SqlDbType.Int;
        }
        /// <summary>
        /// Initializes a new instance of the <see cref="IntFieldAttribute" /> class.
        /// </summary>
        /// <param name="FieldName">Name of the field.</param>
        /// <param name="Type">The type.</param>
        public IntFieldAttribute(string FieldName, SqlIntType Type = SqlIntType.BigInt)
        {
            this.FieldName = FieldName;
            DataType = (SqlDbType)Type;
        }

        /// <summary>
        /// Gets or sets the null value.
        /// </summary>
        /// <value>
        /// The null value.
        /// </value>
        public System.Int32 NullValue { get; set; } = -1;

        /// <summary>
        /// Gets the value.
        /// </summary>
        /// <param name="PropertyValue">The property value.</param>
        /// <returns></returns>
        public override object GetValue(object PropertyValue)
        {
            // With AllowNull set, null or the sentinel NullValue (default -1) becomes DBNull. For
            // example, a property holding -1 saves as NULL, while 0 saves as 0. Without AllowNull,
            // the value is converted to the width named by DataType.
            if (AllowNull && (PropertyValue == null || PropertyValue.ToInt64(0L) == ((object)NullValue).ToInt64(0L))) return DBNull.Value;
            else if (DataType == SqlDbType.BigInt) return PropertyValue.ToInt64(0L);
            else if (DataType == SqlDbType.Int) return PropertyValue.ToInt(0);
            else if (DataType == SqlDbType.SmallInt) return PropertyValue.ToInt16(0);
            else if (DataType == SqlDbType.TinyInt) return Convert.ToByte(PropertyValue);
            else return PropertyValue;
        }

        /// <summary>
        /// Sets the value.
        /// </summary>
        /// <param name="Property">The property.</param>
        /// <param name="Value">The value.</param>
        public override void SetValue(object Target, PropertyInfo Property, object Value)
        {
            Type t = Property.PropertyType;
            // For an enum property, the conversion targets its underlying integer type, so an
            // int-backed enum receives an Int32.
            if (t.BaseType == typeof(Enum)) t = Enum.GetUnderlyingType(t);

            //An oridnary assignment statement will cause an implicit conversion error for certain Types, so we do it manually.
            if (!Value.IsNull() && Value is LookupValue)
                Value = ((LookupValue)Value).ID;

            // A database NULL maps back to the sentinel NullValue, such as -1. This makes loading
            // the mirror of GetValue when AllowNull is set.
            if (Value.IsNull()) Value = NullValue;

            // PropertyInfo.SetValue does not widen or narrow boxed values, so the value is
            // converted to the exact property type first.
            if (t == typeof(Int32) || t == typeof(Int32?)) Value = Value.ToInt();
            else if (t == typeof(Int16) || t == typeof(Int16?)) Value = Value.ToInt16();
            else if (t == typeof(byte) || t == typeof(byte?)) Value = Convert.ToByte(Value);
            base.SetValue(Target, Property, Value);
        }
    }

    /// <summary>
    /// Defines that a value should be treated as a decimal in SQL
    /// </summary>
    /// <seealso cref="System.Attribute" />
    [AttributeUsage(AttributeTargets.Property, Inherited = true, AllowMultiple = false)]
    public class DecFieldAttribute : BaseFieldAttribute
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="DecFieldAttribute"/> class.
        /// </summary>
        public DecFieldAttribute()
        {
            DataType = SqlDbType.Decimal;
        }
        /// <summary>
        /// Initializes a new instance of the <see cref="DecFieldAttribute" /> class.
        /// </summary>
        /// <param name="FieldName">Name of the field.</param>
        /// <param name="Type">The type.</param>
        public DecFieldAttribute(string FieldName, SqlDecType Type = SqlDecType.Decimal)
        {
            this.FieldName = FieldName;
            DataType = (SqlDbType)Type;
        }

        /// <summary>
        /// Gets or sets the null value.
        /// </summary>
        /// <value>
        /// The null value.
        /// </value>
        public decimal NullValue { get; set; } = Decimal.MinusOne;

        /// <summary>
        /// Gets the value.
        /// </summary>
        /// <param name="PropertyValue">The property value.</param>
        /// <returns></returns>
        public override object GetValue(object PropertyValue)
        {
            // A null value, or a value equal to NullValue (default -1), is saved as DBNull when
            // AllowNull is set. Otherwise the value passes through unchanged.
            if (AllowNull && (PropertyValue == null || PropertyValue.ToDecimal(0) == NullValue)) return DBNull.Value;

            return PropertyValue;
        }

        public override void SetValue(object Target, PropertyInfo Property, object Value)
        {
            // A database NULL becomes NullValue (-1) before assignment, so a decimal property
            // never receives DBNull.
            if (Value.IsNull()) Value = NullValue;
            base.SetValue(Target, Property, Value);
        }
    }
}
