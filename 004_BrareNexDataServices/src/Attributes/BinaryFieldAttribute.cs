using System;
using System.Data;
using System.Reflection;

using BrareNex.Common;
using BrareNex.Common.Extensions;
using Syncfusion.Compression;

namespace BrareNex.DataServices.Attributes
{
    /// <summary>
    /// Used to decorate any serializable property in a IRecord class, and map them to table columns in a Database.
    /// Use SqlDbType to specify the type of field in database.
    /// NOTE: When Compress is set, the value is compressed to a Byte array before saving & extracted when loading.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property, Inherited = true, AllowMultiple = false)]
    public class BinaryFieldAttribute : BaseFieldAttribute
    {
        public BinaryFieldAttribute() : this("") { }
        public BinaryFieldAttribute(string FieldName, SqlDbType Type = SqlDbType.Image)
        {
            this.FieldName = FieldName;
            this.DataType = Type;
        }

        /// <summary>
        /// If set to true, data will be compressed before saving to back-end.
        /// </summary>
        public bool Compress { get; set; } = false;

        /// <summary>
        /// Processes the value to be saved in Database. 
        /// This should be overriden by Child classes that need to customize how values are read from the property.
        /// </summary>
        /// <param name="PropertyValue">The property value to be saved.</param>
        public override object GetValue(object PropertyValue)
        {
            // Compression uses the best level, which trades save time for smaller stored data.
            // Loading must use the same Compress setting to read the bytes back.
            if (PropertyValue == null)
                return DBNull.Value;
            else if (Compress)
                return Compressor.Compress(PropertyValue, (int)CompressionLevel.Best);
            else
                return PropertyValue;
        }

        /// <summary>
        /// Processes the value that was loaded from Database. 
        /// This should be overriden by Child classes that need to customize how values are written to the property.
        /// </summary>
        public override void SetValue(object Target, PropertyInfo Property, System.Data.DataRow Row)
        {
            // The column name falls back to the property name. With PreventErrorOnLoad, a missing
            // column leaves the property unchanged.
            string Name = FieldName.OnEmpty(Property.Name);
            if (PreventErrorOnLoad && !Row.Table.Columns.Contains(Name)) return;

            // With Compress, the stored value is cast to a byte array before extraction. A value
            // stored without compression would therefore not load while Compress is set.
            if (Row[Name].IsNull()) Property.SetValue(Target, null);
            else if (Compress) Property.SetValue(Target, Compressor.Extract<object>((byte[])Row[Name]));
            else Property.SetValue(Target, Row[Name]);
        }
    }
}
