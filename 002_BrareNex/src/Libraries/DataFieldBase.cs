using System;
using System.Data;
using System.ComponentModel;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using BrareNex.Common.Extensions;

namespace BrareNex.Libraries
{
    /// <summary>
    /// Declares a keyed collection where the collection KEY is set to the same value as the object's IndexValue
    /// </summary>
    [Serializable()]
    public class KeyedCollection<TKey,TValue> : Common.Collections.KeyedCollection<TKey,TValue> where TValue : IIndexableObject<TKey>
    {
        public KeyedCollection() : base() { }
        public KeyedCollection(IEqualityComparer<TKey> comparer) : base(comparer) { }
        public KeyedCollection(IEnumerable<TValue> InitialValues) : base(InitialValues) { }
        public KeyedCollection(IEnumerable<TValue> InitialValues, IEqualityComparer<TKey> comparer) : base(InitialValues, comparer) { }
        public KeyedCollection(params TValue[] InitialValues) : base(InitialValues) { }
        public KeyedCollection(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
    }

    /// <summary>
    /// A named, typed field. Two fields are equal when their names match ignoring case, and the key
    /// used in keyed collections is the field name.
    /// </summary>
    [Serializable()]
    public class DataFieldBase : IIndexableObject<string>, IEqualityComparer<DataFieldBase> , ICloneable, IDataField
    {
        /// <summary>
        /// A new field starts as DBNull, so IsNull is true until a value is assigned.
        /// </summary>
        private object _value { get; set; } = DBNull.Value;
        private string _FieldName = "";
        private SqlDbType _DataType = SqlDbType.VarChar;
        public bool EnforceDataTypeOnValue { get; set; } = true;
        [DefaultValue(typeof(SqlDbType), "VarChar")]
        public SqlDbType DataType
        {
            get => _DataType;
            set
            {
                _DataType = value;
                // The hook runs after the new value is stored, and it runs even when the value has
                // not changed.
                PropertyChanged("DataType", value);
            }
        }

        public string FieldName {
            get => _FieldName;
            set {
                _FieldName = value;
                PropertyChanged("FieldName", value);
            }
        }

        public object Value {
            get => _value;
            set
            {
                // Only date types are coerced. Values for any other DataType are stored exactly as
                // given.
                if (EnforceDataTypeOnValue)
                {
                    if (DataType.IsDateTime())
                    {
                        // A value that is not a date, or is DateTime.MinValue, is stored as
                        // DBNull. An unset date therefore reaches the database as null.
                        if (!value.IsDateTime() || Convert.ToDateTime(value) == DateTime.MinValue)
                            value = DBNull.Value;
                        else
                            value = Convert.ToDateTime(value);
                    }
                }
                _value = value;
                PropertyChanged("Value", value);
            }
        }

        public string LookupFieldName { get; set; } = "";

        public virtual bool IsLookup {
            get {
                // A name made only of whitespace counts as no lookup. A null LookupFieldName makes
                // Trim throw.
                return LookupFieldName.Trim() != "";
            }
        }

        public string ValueText { get; set; } = "";

        public bool IsNull {
            get {
                // Both a CLR null and DBNull count as null.
                return Value == null || Convert.IsDBNull(Value);
            }
        }

        public SqlParameter GetParameter(bool IncludeValue = true)
        {
            // Any "@" is stripped before one is added back. "Qty", "@Qty" and "@@Qty" all give
            // "@Qty".
            SqlParameter x = new SqlParameter("@" + FieldName.Replace("@", ""), DataType);
            // With IncludeValue false the parameter's Value is left unset. This suits declaring
            // the parameters before the values are known.
            if (IncludeValue)
            {
                x.Value = Value;
            }
            return x;
        }

        #region Constructors

        public DataFieldBase() { }

        public DataFieldBase(string FldName)
        {
            FieldName = FldName;
        }

        public DataFieldBase(string FldName, SqlDbType Type,object mValue = null, bool mEnforceDataType = true)
        {
            FieldName = FldName;
            // DataType and EnforceDataTypeOnValue are set before Value because the Value setter
            // reads both to decide whether to coerce dates.
            DataType = Type.OnReplaceWith(SqlDbType.Bit, SqlDbType.TinyInt);
            EnforceDataTypeOnValue = mEnforceDataType;
            // A null value is turned into DBNull so that IsNull and GetParameter see a database
            // null.
            if (mValue == null)
            {
                Value = System.DBNull.Value;
            }
            else
            {
                Value = mValue;
            }
        }


        public DataFieldBase(string FldName, SqlDbType Type, object mValue, string mLookupFieldName, string mLookupFieldValue, bool mEnforceDataType = true) : this(FldName,Type,mValue,mEnforceDataType)
        {
            // The lookup name and text are assigned after the chained constructor has already set
            // and coerced Value.
            LookupFieldName = mLookupFieldName;
            ValueText = mLookupFieldValue;
        }

        /// <summary>
        /// The copy runs through the main constructor, so the copied value is coerced again. Value
        /// is the same object reference, not a clone.
        /// </summary>
        public DataFieldBase(DataFieldBase Fld) : this(Fld.FieldName, Fld.DataType, Fld.Value, Fld.LookupFieldName, Fld.ValueText, Fld.EnforceDataTypeOnValue) { }

        public DataFieldBase(DataFieldBase Fld, object mValue) : this(Fld)
        {
            // The new value is coerced under the EnforceDataTypeOnValue copied from Fld.
            Value = mValue;
        }

        public DataFieldBase(DataFieldBase Fld, object mValue, string mLookupFieldName, string mLookupFieldValue) : this(Fld, mValue)
        {
            LookupFieldName = mLookupFieldName;
            ValueText = mLookupFieldValue;
        }

        #endregion

        #region Base members

        public virtual string KeyForItem {
            get {
                return FieldName;
            }
        }

        public override string ToString()
        {
            return FieldName;
        }

        public virtual bool Equals(DataFieldBase x, DataFieldBase y)
        {
            // "Qty" equals "QTY". A null FieldName on either side throws.
            return x.FieldName.ToLower() == y.FieldName.ToLower();
        }

        public virtual int GetHashCode(DataFieldBase obj)
        {
            // The hash lowercases the name the same way Equals does, so equal fields hash alike.
            return obj.FieldName.ToLower().GetHashCode();
        }

        public virtual object Clone()
        {
            // This always builds a plain DataFieldBase. A derived type gets a base instance back
            // unless it overrides Clone.
            return new DataFieldBase(this);
        }
        #endregion

        #region Methods to overload
        /// <summary>
        /// This does nothing by default. Derived types override it to react to DataType, FieldName
        /// and Value changes.
        /// </summary>
        protected virtual void PropertyChanged(string PropertyName, object Value) { }
        #endregion
    }

    public static class DataExt
    {
        /// <summary>
        /// Reads the data from the associated database into a brand new DataTable object.
        /// </summary>
        public static DataTable SQLRead(this SqlCommand cmd, string TableName = "")
        {
            SqlDataAdapter da = null;
            DataTable dt = new DataTable();
            try
            {
                // Fill opens a closed connection and closes it again. Only the first result set is
                // loaded into the table.
                da = new SqlDataAdapter(cmd);
                da.Fill(dt);
                // With no name given, the table keeps the empty name Fill left it.
                if (!TableName.IsEmpty()) dt.TableName = TableName;
                return dt;
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                da = null;
            }
        }

        /// <summary>
        /// Reads the data from the associated database into a brand new DataSet object.
        /// </summary>
        /// <param name="TableNames">Array of table names to give the results from the databse. Tables are the records in the order they are returned from the query</param>
        public static DataSet SQLReadDS(this System.Data.Common.DbCommand cmd, string[] TableNames = null, string DataSetName = "SQLRead_Results")
        {
            System.Data.Common.DbDataAdapter da = null;
            DataSet ds = new DataSet();
            try
            {
                // Only these three exact command types are handled, and subclasses do not match.
                // Any other type leaves da null, and Fill then throws.
                if (cmd.GetType() == typeof(SqlCommand))
                    da = new SqlDataAdapter((SqlCommand)cmd);
                else if (cmd.GetType() == typeof(System.Data.Odbc.OdbcCommand))
                    da = new System.Data.Odbc.OdbcDataAdapter((System.Data.Odbc.OdbcCommand)cmd);
                else if (cmd.GetType() == typeof(System.Data.OleDb.OleDbCommand))
                    da = new System.Data.OleDb.OleDbDataAdapter((System.Data.OleDb.OleDbCommand)cmd);
                // Fill names the tables "Table", "Table1", "Table2" and so on, in the order the
                // query returns them.
                da.Fill(ds);
                ds.DataSetName = DataSetName;
                if (TableNames != null)
                {
                    // Only as many tables are renamed as both sides have. With 3 tables and 2
                    // names, the third keeps "Table2". Extra names are ignored.
                    int to = (ds.Tables.Count < TableNames.Length ? ds.Tables.Count : TableNames.Length);
                    for (int x = 0; x < to; x++)
                    {
                        ds.Tables[x].TableName = TableNames[x];
                    }
                }
                return ds;
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                da = null;
            }
        }

        /// <summary>
        /// Sets the CommandTimeout property of the SqlCommand object and returns the object
        /// </summary>
        /// <param name="NewTimeout">New timeout value in seconds.</param>
        public static SqlCommand Timeout(this SqlCommand cmd, int NewTimeout = 30)
        {
            // A value of 0 means no time limit. The same command is returned so calls can be
            // chained.
            cmd.CommandTimeout = NewTimeout;
            return cmd;
        }

        /// <summary>
        /// Fetches a filtered Table based on the source and the options.
        /// </summary>
        /// <param name="Source">Source Table</param>
        /// <param name="CustomFilter">Filter Clause e.g. "Description like '%CHEESE%'". Enter * alone to return all records</param>
        /// <param name="SortOrder">Sort Order e.g. "Description Asc"</param>
        public static DataTable ToFilteredTable(this DataTable Source, string CustomFilter, string SortOrder = "")
        {
            var dv = new DataView(Source);
            if (CustomFilter?.Trim() != "*") dv.RowFilter = CustomFilter;
            if (!SortOrder.IsEmpty()) dv.Sort = SortOrder;
            // ToTable builds a new table from the filtered view. Source is not changed.
            return dv.ToTable(Source.TableName);
        }

        //Gets a list of IDs from the selected column
        public static List<int> GetIDs(this DataTable Tbl, string Fieldname) => Tbl.AsEnumerable().Where(row => (!Convert.IsDBNull(row[Fieldname]))).Select(row => row[Fieldname].ToInt()).ToList();

        /// <summary>
        /// Get the value of a single Data row, looked up by a key field.
        /// </summary>
        /// <param name="KeyFieldName">Key Field name to use in the lookup</param>
        /// <param name="KeyFieldValue">Key value to use in the lookup</param>
        /// <param name="FieldName">Field name whose value is returned</param>
        /// <param name="OnNotFound">Value to return if key is not found</param>
        public static object GetValue(this System.Data.DataTable Source, string KeyFieldName, object KeyFieldValue, string FieldName, object OnNotFound = null)
        {
            // Strings and dates are wrapped in quotes with inner quotes doubled, so "O'Neil"
            // becomes 'O''Neil'. Other types are inserted as their ToString text, so 5 gives "ID =
            // 5". A null key throws.
            var _KeyFieldValue = KeyFieldValue.ToString();
            if (KeyFieldValue.GetType() == typeof(string) || KeyFieldValue.GetType() == typeof(DateTime)) _KeyFieldValue = "'" + _KeyFieldValue.Replace("'", "''") + "'";
            DataRow[] Rows = Source.Select($"{KeyFieldName} = {_KeyFieldValue}");
            // A missing result column returns OnNotFound rather than throwing. When several rows
            // match, the first one wins.
            if (Rows.Length == 0 || !Source.Columns.Contains(FieldName)) return OnNotFound;
            return Rows[0][FieldName];
        }

        /// <summary>
        /// Converts a dataset into a queue (first in, first out) of tables
        /// </summary>
        /// <param name="Original">True returns the original object, False returns a copy of the original object</param>
        public static Queue<DataTable> ToQueue(this DataSet ds, bool Original = true)
        {
            Queue<DataTable> q = new Queue<DataTable>();
            for (int x = 0; x < ds.Tables.Count; x++)
            {
                // With Original true, the queued tables are the same instances and still belong to
                // ds. Copy gives detached tables that include the data.
                if (Original)
                    q.Enqueue(ds.Tables[x]);
                else
                    q.Enqueue(ds.Tables[x].Copy());
            }
            return q;
        }

        /// <summary>
        /// Updates the values of a parameter with the values of the class properties which it represents
        /// </summary>
        /// <param name="cmd">Target command object</param>
        /// <param name="UsePropertiesFrom">Source object from which to get values.<br/>
        /// The name of the source properties are the name of the parameters in the target command to update.<br/>
        /// If a match is not found, the parameter is ignored
        /// </param>
        public static void UpdateParameterValues(this System.Data.SqlClient.SqlCommand cmd, object UsePropertiesFrom)
        {
            System.Reflection.PropertyInfo[] props = UsePropertiesFrom.GetType().GetProperties();
            for (int x = 0; x < props.Length; x++)
            {
                System.Reflection.PropertyInfo pi = props[x];
                // Public properties are matched to parameters by adding "@" to the property name.
                // Parameters with no matching property keep their current values.
                string parameterName = "@" + pi.Name;
                if (!cmd.Parameters.Contains(parameterName)) continue;
                System.Data.SqlClient.SqlParameter pr = cmd.Parameters[parameterName];
                var value = pi.GetValue(UsePropertiesFrom);
                if (pr.SqlDbType.IsDateTime())
                    pr.Value = value.ToDateTime().ToSqlValue(false);
                else
                    pr.Value = value;
            }
        }

        /// <summary>
        /// Creates an Enumeration of values of type boolean and Description with ID (True, False)
        /// </summary>
        /// <param name="FirstValue">If True, returns [1, sTrue] then [0, sFalse].<br/>If False, returns [0, sFalse] then [1, sTrue]</param>
        /// <param name="sTrue">Description to use for the value 1</param>
        /// <param name="sFalse">Description to use for the value 0</param>
        /// <param name="TableName">Optional name of the table</param>
        public static DataTable ToDataTable(this bool FirstValue, string sTrue = "Yes", string sFalse = "No", string TableName = "BooleanList")
        {
            DataTable x = new DataTable(TableName.OnEmpty("BooleanList"));
            x.Columns.AddRange(new DataColumn[]{
                new DataColumn("ID", typeof(byte)),
                new DataColumn("Description", typeof(string))
            });
            // These two checks put row 1 either before or after row 0. The ID column is a byte.
            if (FirstValue) x.Rows.Add(1, sTrue);
            x.Rows.Add(0, sFalse);
            if (!FirstValue) x.Rows.Add(1, sTrue);
            return x;
        }

        /// <summary>
        /// Converts a collection of IEntityToData entities to a datatable representing the details
        /// </summary>
        /// <param name="Source">List of IEntityToData entities</param>
        /// <param name="TableName">Name of the table to return</param>
        public static DataTable ToDataTable(this IEnumerable<Common.Transport.IEntityToData> Source,string TableName = "")
        {
            // An empty source returns an unnamed table with no columns, and TableName is not
            // applied to it.
            if (Source.Count() == 0) return new DataTable();
            // The first entity defines the columns. Every later entity is added as a row into that
            // schema.
            DataTable tbl = Source.ElementAt(0).ToDataTable();
            for (int x = 1; x < Source.Count(); x++)
            {
                Source.ElementAt(x).ToNewDatarow(tbl);
            }
            if (!TableName.IsEmpty()) tbl.TableName = TableName;
            return tbl;
        }

        /// <summary>
        /// Converts a collection of LookupValue elements into a table with two selected column names
        /// </summary>
        /// <param name="fldID">Name of the column containing the ID values.</param>
        /// <param name="fldText">Name of the column containing the Text values.</param>
        public static DataTable ToDataTable(this IEnumerable<Common.LookupValue> Source, string fldID = "ID", string fldText = "Text", string TableName = "LookupValue")
        {
            DataTable tbl = new DataTable(TableName);
            tbl.Columns.Add(fldID, typeof(int));
            tbl.Columns.Add(fldText, typeof(string));
            for (int x = 0; x < Source.Count(); x++)
            {
                var item = Source.ElementAt(x);
                tbl.Rows.Add(item.ID, item.Text);
            }
            return tbl;
        }

        /// <summary>
        /// Converts a row collection into a List of DataRows
        /// </summary>
        public static List<DataRow> ToList(this DataRowCollection Rows)
        {
            var rr = new List<DataRow>();
            for(int x =0; x < Rows.Count; x++)
            {
                rr.Add(Rows[x]);
            }
            return rr;
        }

        public static List<T> ToList<T>(this DataTable Tbl, Func<DataRow,T> NewItem)
        {
            var items = new List<T>();
            for(int x = 0; x < Tbl.Rows.Count; x++)
            {
                T item = NewItem(Tbl.Rows[x]);
                // Returning null from NewItem skips the row. When T is a value type, every row is
                // kept.
                if (item != null) items.Add(item);
            }
            return items;
        }

        /// <summary>
        /// Returns the value of the given field in a safe manner
        /// </summary>
        /// <param name="OnNull">Value to return when value is null (not found)</param>
        /// <param name="OnFieldNotFound">Value to return when the field is not found</param>
        public static object Get(this DataRow Row, string FieldName, object OnNull = null,object OnFieldNotFound = null)
        {
            // Three outcomes are possible: the value itself, OnNull for a null value, or a
            // fallback for a missing column. A missing column never throws.
            if (Row.Table.Columns.Contains(FieldName))
            {
                if (Row[FieldName].IsNull())
                    return OnNull;
                else
                    return Row[FieldName];
            }
            else return OnFieldNotFound.OnNull(OnNull);
        }
    }
}
