using BrareNex.Common;
using BrareNex.Common.Collections;
using BrareNex.Common.Data;
using BrareNex.Common.Extensions;
using BrareNex.Common.ManagerForms;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace BrareNex.Libraries.ServerObjects
{
    /// <summary>
    /// Contains handlers to process metadata information about a server table
    /// </summary>
    /// <typeparam name="TTableNo">Table number as a strong types enumeration (preferred) or integer</typeparam>
    [System.Serializable]
    public class MetaTable<TTableNo> : IIndexableObject<string>
        where TTableNo : struct
    {
        #region Properties

        protected bool _IsInitialized = false;

        /// <summary>
        /// Whether the class has been initialized
        /// </summary>
        public bool IsInitialized { get => _IsInitialized; }

        /// <summary>
        /// A valid table number as defined in the server systems
        /// </summary>
        public TTableNo TableNo { get; set; }

        /// <summary>
        /// Provides the instance of the database table if one, parallel to this metadata object exists in the server
        /// </summary>
        public DatabaseTable Table { get; set; } = null;

        /// <summary>
        /// Represents the list of all fields on this table, each with its own metadata definitions, like whether it is a Primary key and its data type
        /// </summary>
        public FieldCollection<Field> Fields { get; } = new FieldCollection<Field>();

        /// <summary>
        /// Stores additional settings regarding the filter definitions and rules for some of the fields on this meta-table
        /// </summary>
        public KeyedCollection<string, FilterFieldDef> FilterDefs { get; } = new KeyedCollection<string, FilterFieldDef>(new BrareNex.Common.Helpers.InsensitiveEqualityComparer());

        /// <summary>
        /// Gets a list of default column names for selected and ordered field selection process.
        /// </summary>
        public virtual string[] DefaultColumnNames { get; set; } = null;

        /// <summary>
        /// Gets a list of default filter field names for selected and ordered field selection process.
        /// </summary>
        public virtual string[] DefaultFilterFields { get; set; } = null;

        #endregion Properties

        // =============================================================================================
        #region Methods

        /// <summary>
        /// Initializes a new instance of the <see cref="MetaTable{TTableNo}"/> class with an autonumber integer primary key named ID.
        /// </summary>
        /// <param name="TblNr">The table number.</param>
        /// <param name="InitNow">if set to <c>true</c> initialize the fields and filter definitions.</param>
        public MetaTable(TTableNo TblNr, bool InitNow = false)
            : this(TblNr, "ID", SqlDbType.Int, true, InitNow)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MetaTable{TTableNo}"/> class.
        /// </summary>
        /// <param name="TblNr">The table number.</param>
        /// <param name="fldPK">The name of the primary key.</param>
        /// <param name="typPK">Data type of the primary key.</param>
        /// <param name="AutoNumber">if set to <c>true</c> when the primary key is autonumber.</param>
        /// <param name="InitNow">if set to <c>true</c> initialize the fields and filter definitions.</param>
        public MetaTable(TTableNo TblNr, string fldPK, SqlDbType typPK = SqlDbType.Int, bool AutoNumber = true, bool InitNow = false)
        {
            TableNo = TblNr;
            Fields.PrimaryKey = Field.New(fldPK, typPK, "Primary Key").initPK(!AutoNumber, !AutoNumber, false);
            if (InitNow)
                Init();
        }

        public MetaTable(DatabaseTable<TTableNo> TableInfo, bool InitNow = false)
        {
            Table = TableInfo;
            TableNo = TableInfo.TableNo;
            Fields.PrimaryKey = TableInfo.fldPK;
            if (InitNow)
            {
                Init();
            }
        }

        /// <summary>
        /// Check and add definitions to the given field object. Is called by the rest of the Add methods after the field has been created.
        /// </summary>
        /// <param name="Fld">The field object to check and add definitions to</param>
        /// <param name="IsFilter">Whether the field is to be used for filtering </param>
        /// <param name="IsReqFilter">whether the field is to be forcibly listed on the filter fields selector</param>
        /// <param name="Importable">whether the field is to be made available on the importable fields selector</param>
        protected void CheckAddParams(Field Fld, FilterTypeEnum? IsFilter = null, bool IsReqFilter = false, bool Importable = true)
        {
            if (Importable)
                Fld.Options.Add(FieldOptionEnum.Importable);

            if (!IsFilter.HasValue)
                return;

            FilterDefs.Add(new FilterFieldDef(Fld.FieldName, IsFilter.Value, IsReqFilter));
        }

        /// <summary>
        /// Adds the given filed to the field collection of this table metadata
        /// </summary>
        /// <param name="Fld">A fully defined field object to add</param>
        /// <returns></returns>
        public Field Add(Field Fld)
        {
            Fields.Add(Fld);
            return Fld;
        }

        /// <summary>
        /// A simplified approach to crating and adding a field objects for common data types.
        /// </summary>
        /// <param name="FieldName">The name of the field</param>
        /// <param name="DataType">SqlServer Data type to use for this field</param>
        /// <param name="Text">A user friendly text of the field</param>
        /// <param name="Nullable">Whether the field is allowed to be empty</param>
        /// <param name="LookupTableNo">A valid table number to consider as the lookup table for this field. The field's actual value is its ID referring to the lookup table.</param>
        /// <param name="NullText">The text to display to the user in case the field is empty or invalid for a lookup field</param>
        /// <param name="Format">Optional formatting string for numeric fields</param>
        /// <param name="IsFilter">Whether this field is to be used as a filter field</param>
        /// <param name="IsReqFilter">whether the field is to be forcibly listed on the filter fields selector</param>
        /// <returns>A valid field object that can be taylored further</returns>
        public Field Add(string FieldName, SqlDbType DataType, string Text, bool Nullable = false, int LookupTableNo = -1, string NullText = "", string Format = "", FilterTypeEnum? IsFilter = null, bool IsReqFilter = false, bool Importable = false)
        {
            var fld = Fields.Add(FieldName, Text, DataType, Nullable);
            fld.LookupTableNo = LookupTableNo;
            fld.NullValueText = NullText;
            fld.DisplayFormat = Format;
            CheckAddParams(fld, IsFilter, IsReqFilter, Importable);
            return fld;
        }

        /// <summary>
        /// Adds a text field to this table metadata. Adds filter information automatically if it is defined as a filter field
        /// </summary>
        /// <param name="FieldName">Name of the field</param>
        /// <param name="Text">Display text of the field</param>
        /// <param name="AllowNull">Whether the field allows nulls</param>
        /// <param name="NullText">What to display to the user in case the field is not set</param>
        /// <param name="type">SQLServer supported string type</param>
        /// <param name="IsFilter">Whether this filed can be used for filtering</param>
        /// <param name="IsReqFilter">Whether the field to be forcibly included in the filter fields selector</param>
        /// <returns></returns>
        protected Field AddStr(string FieldName, string Text, bool AllowNull = false, string NullText = "", SqlStrType type = SqlStrType.VarChar, FilterTypeEnum? IsFilter = null, bool IsReqFilter = false, bool Importable = true)
        {
            var fld = Field.New(FieldName, Text, (SqlDbType)type).initNullable(AllowNull, NullText);
            CheckAddParams(fld, IsFilter, IsReqFilter, Importable);
            Fields.Add(fld);
            return fld;
        }

        /// <summary>
        /// Adds a date/time field definition to the table meta data
        /// </summary>
        /// <param name="FieldName">The name of the field.</param>
        /// <param name="Text">The display text of the field</param>
        /// <param name="AllowNull">Whether the field allows empty dates</param>
        /// <param name="NullText">The message to be displayed to the user when the field is empty</param>
        /// <param name="Format">Standard .net datetime format display string</param>
        /// <param name="type">SQL server date/time data type</param>
        /// <param name="IsFilter">Whether this filed can be used for filtering</param>
        /// <param name="IsReqFilter">Whether the field to be forcibly included in the filter fields selector</param>
        /// <returns></returns>
        protected Field AddDtm(string FieldName, string Text, bool AllowNull = true, string NullText = "", string Format = "-1", SqlDateType type = SqlDateType.DateTime, FilterTypeEnum? IsFilter = null, bool IsReqFilter = false, bool Importable = true)
        {
            if (Format == "-1")
                Format = "yyyy-MM-dd";

            var fld = Field.New(FieldName, Text, (SqlDbType)type).initNullable(AllowNull, NullText).initBehaviour(Format);
            CheckAddParams(fld, IsFilter, IsReqFilter, Importable);
            Fields.Add(fld);
            return fld;
        }

        /// <summary>
        /// Adds a decimal field (float, money, decimal) to the table meta data
        /// </summary>
        /// <param name="FieldName">The name of the field.</param>
        /// <param name="Text">The display text of the field</param>
        /// <param name="AllowNull">Whether the field is allowed to be ampty</param>
        /// <param name="Format">The .net standard format string to be used when displaying the data to the user</param>
        /// <param name="type">Data type of the field</param>
        /// <param name="IsFilter">Whether this filed can be used for filtering</param>
        /// <param name="IsReqFilter">Whether the field to be forcibly included in the filter fields selector</param>
        /// <returns></returns>
        protected Field AddDec(string FieldName, string Text, bool AllowNull = false, string Format = "", SqlDecType type = SqlDecType.Decimal, FilterTypeEnum? IsFilter = null, bool IsReqFilter = false, bool Importable = true)
        {
            if (Format == "-1")
                Format = "#,##0.00";

            var fld = Field.New(FieldName, Text, (SqlDbType)type).initNullable(AllowNull);
            if (!Format.IsEmpty())
                fld.DisplayFormat = Format;

            CheckAddParams(fld, IsFilter, IsReqFilter, Importable);
            Fields.Add(fld);
            return fld;
        }

        /// <summary>
        /// Adds an interger field (short, int32, long, etc) to the table meta data
        /// </summary>
        /// <param name="FieldName">The name of the field.</param>
        /// <param name="Text">The display text of the field</param>
        /// <param name="AllowNull">if true the field is allowed to be empty</param>
        /// <param name="type">Data type of the field</param>
        /// <param name="IsFilter">Whether this filed can be used for filtering</param>
        /// <param name="IsReqFilter">Whether the field to be forcibly included in the filter fields selector</param>
        /// <returns></returns>
        protected Field AddInt(string FieldName, string Text, bool AllowNull = false, SqlIntType type = SqlIntType.Int, FilterTypeEnum? IsFilter = null, bool IsReqFilter = false, bool Importable = true)
        {
            var fld = Field.New(FieldName, Text, (SqlDbType)type).initNullable(AllowNull);
            CheckAddParams(fld, IsFilter, IsReqFilter, Importable);
            Add(fld);
            return fld;
        }

        /// <summary>
        /// Adds a lookup field (int) to the table meta data.
        /// </summary>
        /// <param name="FieldName">The name of the field.</param>
        /// <param name="Text">The display text of the field</param>
        /// <param name="LookupNo">A valid table number to be used as the lookup table to get the descriptive data for this field</param>
        /// <param name="DescFieldName">Optional name of the auto created text field to hold the descriptive data. When omitted, the system assumes the text filed name is the same as this field, excluding the last two letters if any (if this field name ends with 'ID').</param>
        /// <param name="AllowNull">whether this field can be left empty</param>
        /// <param name="NullText">The display text of the lookup descriptive field in case the field is empty</param>
        /// <param name="type">Data type of the lookup field. The descriptive field is always of type string (nvarchar)</param>
        /// <param name="IsFilter">Whether this filed can be used for filtering</param>
        /// <param name="IsReqFilter">Whether the field to be forcibly included in the filter fields selector</param>
        /// <param name="DescFilter">Whether the descriptive field to be included in the filter fields selector instead</param>
        /// <returns>A value-pair like collection of the created lookup fields. Value1 will always contain the lookup id field. Value2 is only valid when a descriptive field was created.</returns>
        protected Object<Field, Field> AddInt(string FieldName, string Text, int LookupNo, string DescFieldName, bool AllowNull = false, string NullText = "", SqlIntType type = SqlIntType.Int, FilterTypeEnum? IsFilter = null, bool IsReqFilter = false, bool DescFilter = false, bool Importable = true)
        {
            var fld = Field.New(FieldName, Text, (SqlDbType)type).initBehaviour("", LookupNo).initNullable(AllowNull, NullText);
            CheckAddParams(fld, IsFilter, IsReqFilter, Importable);
            var Rslt = new Object<Field, Field>();
            Rslt.Value1 = Add(fld);

            if (DescFieldName == "-1")
                if (FieldName.ToUpper().EndsWith("ID"))
                    DescFieldName = FieldName.Substring(0, FieldName.Length - 2);
                else
                    DescFieldName = "";

            FilterTypeEnum? ftFilter = null;
            if (DescFilter)
                ftFilter = FilterTypeEnum.Descriptive;
            if (!DescFieldName.IsEmpty())
            {
                fld.LookupFieldName = DescFieldName;
                Rslt.Value2 = AddStr(DescFieldName, Text, AllowNull, NullText, SqlStrType.VarChar, ftFilter, false, false);
            }
            return Rslt;
        }

        /// <summary>
        /// Returns this table meta-data as column collections, based on its field collection
        /// </summary>
        /// <returns></returns>
        public FieldCollection<Column> GetColumns()
        {
            var Results = new FieldCollection<Column>();
            for (var i = 0; i < Fields.Count; i++)
            {
                if (!Fields[i].FieldName.EndsWith("ID"))
                    Results.Add(Fields[i].Clone<Column>());
            }

            ProcessTableColumns(Results);
            return Results;
        }

        public FieldCollection<Column> GetColumns(DataTable Tbl, bool ReturnDefaultIfNone = true)
        {
            var AllCols = GetColumns();
            var Results = new FieldCollection<Column>();
            for (int i = 0; i < Tbl.Rows.Count; i++)
            {
                var fn = Tbl.Rows[i]["FieldName"].ToString();
                var col = AllCols[fn];
                if (col == null)
                    continue;

                Results.Add(col);
                if (Tbl.Columns.Contains("Width") && !Convert.IsDBNull(Tbl.Rows[i]["Width"]))
                    col.Width = Tbl.Rows[i]["Width"].ToInt16(0);

                if (Tbl.Columns.Contains("DisplayFormat") && !Convert.IsDBNull(Tbl.Rows[i]["DisplayFormat"]))
                    col.DisplayFormat = Tbl.Rows[i]["DisplayFormat"].ToString();
                if (Tbl.Columns.Contains("Align") && !Convert.IsDBNull(Tbl.Rows[i]["Align"]))
                    col.Align = (System.Drawing.ContentAlignment)Tbl.Rows[i]["Align"].ToInt16(0);
            }
            if (Results.Count == 0 && ReturnDefaultIfNone && DefaultColumnNames?.Length > 0)
                Results.AddRange(DefaultColumnNames.Where(item => AllCols.Contains(item)).Select(item => AllCols[item]), false);

            return Results;
        }

        /// <summary>
        /// Called after this table column collection has been populated by the meta data of the table and before returning the results to the calling process.
        /// Use this method to change details on any of the columns in the collection to suit special cases.
        /// </summary>
        /// <param name="Items">The collection of columns as defined based on the meta table fields collection</param>
        protected virtual void ProcessTableColumns(FieldCollection<Column> Items)
        {
        }

        /// <summary>
        /// Returns the list of fiels as they would be used to create filter on their respective forms.
        /// </summary>
        /// <param name="RequiredOnly">Set to true to return only required fields</param>
        /// <returns></returns>
        public FieldCollection<FilterField> GetFilterFields(bool RequiredOnly = false)
        {
            if (Fields.Count == 0)
                Init();

            var Rslt = new FieldCollection<FilterField>(
                FilterDefs.Where(item => Fields.Contains(item.FieldName) && (!RequiredOnly || item.IsRequired))
                .OrderBy(item => (byte)item.FldType)
                .Select(item => new FilterField(Fields[item.FieldName], item))
                );
            ProcessFilterFields(Rslt);
            return Rslt;
        }

        /// <summary>
        /// Returns the list of filter fields, comparing the selection to the given data table.
        /// </summary>
        /// <param name="Tbl">The data table</param>
        /// <param name="ReturnDefaultIfNone">if true a default list will be returned if none is specified, otherwise, only what was given compared against the default result, is returned</param>
        /// <returns></returns>
        public FieldCollection<FilterField> GetFilterFields(DataTable Tbl, bool ReturnDefaultIfNone = true)
        {
            var Results = new List<string>();
            for (int i = 0; i <= Tbl.Rows.Count - 1; i++)
            {
                Results.Add(Tbl.Rows[i]["FieldName"].ToString());
            }
            if (Results.Count == 0 && ReturnDefaultIfNone && DefaultFilterFields?.Length > 0)
                Results.AddRange(DefaultFilterFields);
            return GetFilterFields(Results);
        }

        /// <summary>
        /// Return the filter field information from the current metadata only for the give field names, keeping the given order
        /// </summary>
        /// <param name="FieldNames">List of fields for which filter details are to be returned</param>
        /// <returns></returns>
        public FieldCollection<FilterField> GetFilterFields(IEnumerable<string> FieldNames)
        {
            if (Fields.Count == 0)
                Init();
            var All = GetFilterFields();
            var Lst = new FieldCollection<FilterField>();

            var fldx = FieldNames.Where(item => All.Contains(item)).Select(item => All[item]).ToList();
            if (fldx.Count > 0)
                Lst.AddRange(fldx, false);

            fldx = All.Where(item => item.Options.Contains(FieldOptionEnum.In) && !Lst.Contains(item.FieldName)).ToList();
            if (fldx.Count > 0)
                Lst.AddRange(fldx, false);

            ProcessFilterFields(Lst);
            return Lst;
        }

        protected virtual void ProcessFilterFields(FieldCollection<FilterField> Items)
        {
        }

        /// <summary>
        /// Initializes this instance.
        /// </summary>
        public void Init()
        {
            if (IsInitialized)
                return;

            InitFields();
            _IsInitialized = true;
        }

        /// <summary>
        /// When overridden in an inherited class, sets up the details in the current object. More importantly this is the place to setup the Fields collection based on the target table information
        /// </summary>
        protected virtual void InitFields()
        {
            Fields.Clear();
            FilterDefs.Clear();
        }
        #endregion Methods

        // =============================================================================================
        #region Common

        /// <summary>
        /// A unique identifier of this server table metadata object
        /// </summary>
        public virtual string KeyForItem => TableNo.ToString();

        /// <summary>
        /// Same as the KeyForItem. Returns the table number in string format as a unique identifier of this table in the collection
        /// </summary>
        /// <returns>String version of TableNo enumeration value</returns>
        public override string ToString()
        {
            return KeyForItem.ToString();
        }

        #endregion Common

        // =============================================================================================
        #region Field Selection

        /// <summary>
        /// Returns a field selection object for this table. Can be used by various methods to set/return specific or all available columns or filters etc...
        /// </summary>
        /// <param name="ForEditor">Specifies for what this object will be used, e.g. for filter filed selection or for column selection etc...</param>
        /// <param name="tblSelection">Current selection of the user for the given editor cast as a data table. This would have been provided by the client application</param>
        /// <returns></returns>
        public FieldSelectionData GetFieldSelectionData(FieldUseEnum ForEditor, DataTable tblSelection = null)
        {
            if (!IsInitialized)
                Init();

            var Rslt = new FieldSelectionData(Convert.ToInt32(TableNo), ForEditor);
            if (ForEditor == FieldUseEnum.Filters)
            {
                Rslt.AllFields.AddRange(GetFilterFields(), false);
                Rslt.Required.AddRange(FilterDefs.Where(item => item.IsRequired).Select(item => item.FieldName));
            }
            else if (ForEditor == FieldUseEnum.Columns)
                Rslt.AllFields.AddRange(GetColumns(), false);
            else
                Rslt.AllFields.AddRange(Fields, false);

            if (tblSelection != null)
            {
                for (int i = 0; i < tblSelection.Rows.Count; i++)
                {
                    var Fld = Rslt.AllFields[tblSelection.Rows[i]["FieldName"].ToString()];
                    if (Fld != null)
                        Rslt.Selected.Add(Fld.FieldName);
                }
            }
            return Rslt;
        }

        #endregion Field Selection
    }
}
