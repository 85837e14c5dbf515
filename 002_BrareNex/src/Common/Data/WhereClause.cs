/*
 * Builds SQL filter text and its typed parameters, then turns them into SqlCommand objects or
 * inline SQL strings. FieldCollection is a keyed list of data fields looked up by normalised name,
 * and WhereClause holds its parameters in one. A WhereClause holds either flat text in a
 * StringBuilder or a WhereClauseBuilder whose fields are replayed into a flat copy before any SQL
 * is produced. DataListRequest adds a field list, sort, source and timeout, and reads table
 * defaults from a DatabaseTable to compose a full SELECT.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Data;
using System.Data.SqlClient;
using System.Runtime.Serialization;
using BrareNex.Common.Extensions;
using BrareNex.Libraries.ServerObjects;

namespace BrareNex.Common.Data
{
    /// <summary>
    /// Keyed collection of data fields whose key is the field name lowercased and trimmed, so "Name
    /// " and "name" are the same entry, and every by-name lookup goes through the same
    /// normalisation.
    /// </summary>
    [Serializable()]
    public class FieldCollection<T> : System.Collections.ObjectModel.KeyedCollection<string, T>, ISerializable where T : BrareNex.Libraries.IDataField
    {
        protected override string GetKeyForItem(T item)
        {
            return getKey(item.FieldName);
        }
        /// <summary>
        /// Every by-name member funnels through here, so changing the normalisation changes which
        /// names collide.
        /// </summary>
        protected string getKey(string FieldName)
        {
            return FieldName.ToLower().Trim();
        }
        public bool Contains(string FieldName)
        {
            return base.Contains(getKey(FieldName));
        }
        /// <summary>
        /// Looks the item up by key first, so a missing name throws from the keyed indexer rather
        /// than returning -1.
        /// </summary>
        public int IndexOf(string FieldName)
        {
            return IndexOf(this[FieldName]);
        }
        public bool Remove(string FieldName)
        {
            return base.Remove(getKey(FieldName));
        }
        new public T this[string FieldName] { get { return base[getKey(FieldName)]; } }
        /// <summary>
        /// Fallback indexer: returns NotFound instead of throwing when the normalised name is
        /// absent.
        /// </summary>
        new public T this[string FieldName, T NotFound] { get { return Contains(FieldName) ? this[FieldName] : NotFound; } }
        /// <summary>
        /// With PreventDuplicates false, an item whose name is already present makes Add throw;
        /// with true it is skipped silently and the first one kept.
        /// </summary>
        public void AddRange(IEnumerable<T> Items, bool PreventDuplicates = false)
        {
            for (int i = 0; i < Items.Count(); i++)
            {
                T row = Items.ElementAt(i);
                if (!PreventDuplicates || !Contains(row.FieldName)) Add(row);
            }
        }
        public T Add(string FieldName, SqlDbType FldType, object Value = null, bool OverwriteIfExists = false)
        {
            return Add(FieldName, "", FldType, Value, OverwriteIfExists);
        }
        /// <summary>
        /// Known field types are built through their own factories or constructors; any other T is
        /// created with its parameterless constructor, and Text is set by reflection only when T
        /// has a Text property and Text is not empty.
        /// </summary>
        public T Add(string FieldName, string Text, SqlDbType FldType, object Value = null, bool OverwriteIfExists = false)
        {
            T NewItem = default(T);
            if (typeof(T) == typeof(BrareNex.Libraries.DataFieldBase)) NewItem = (T)Convert.ChangeType(new BrareNex.Libraries.DataFieldBase(FieldName, FldType, Value, true), typeof(T));
            else if (typeof(T) == typeof(Field)) NewItem = (T)Convert.ChangeType(Field.New(FieldName, FldType, Text), typeof(T));
            else if (typeof(T) == typeof(BrareNex.Common.ManagerForms.Column)) NewItem = (T)Convert.ChangeType(BrareNex.Common.ManagerForms.Column.New(FieldName, Text, FldType), typeof(T));
            else if (typeof(T) == typeof(BrareNex.Common.ManagerForms.FilterField)) NewItem = (T)Convert.ChangeType(new BrareNex.Common.ManagerForms.FilterField() { FieldName = FieldName, DataType = FldType, Text = Text }, typeof(T));
            else
            {
                NewItem = Activator.CreateInstance<T>();
                NewItem.FieldName = FieldName;
                NewItem.DataType = FldType;
                if(!StringExt.IsEmpty(Text))
                {
                    if (typeof(T).GetProperty("Text") != null) NewItem.GetType().GetProperty("Text").SetValue(NewItem, Text);
                }
            }
            // On a duplicate name with OverwriteIfExists, the freshly built item is discarded and
            // only the existing item's Value changes, so its type and Text stay as first added.
            if (Contains(FieldName))
            {
                if (!OverwriteIfExists) throw new ArgumentException("The field with the same name has already been added to the FieldCollection object.");
                else
                {
                    NewItem = this[FieldName];
                    NewItem.Value = Value;
                }
            }
            else
            {
                NewItem.Value = Value;
                Add(NewItem);
            }
            return NewItem;
        }
        /// <summary>
        /// A null string, or one equal to NullIf, is stored as DBNull so the parameter is sent as
        /// SQL NULL.
        /// </summary>
        public T AddQ(string FieldName, string Value, SqlDbType DataType = SqlDbType.VarChar, string NullIf = null, bool OverwriteIfExists = false)
        {
            object val = Value;
            if (Value.IsNull() || (!NullIf.IsNull() && Value == NullIf)) val = DBNull.Value;
            return Add(FieldName, DataType, val, OverwriteIfExists);
        }
        /// <summary>
        /// NullIf defaults to -1, so AddQ("Qty", -1) stores DBNull; pass null for NullIf to keep -1
        /// as a real value.
        /// </summary>
        public T AddQ(string FieldName, int Value, SqlDbType DataType = SqlDbType.Int, int? NullIf = -1, bool OverwriteIfExists = false)
        {
            object val = Value;
            if (NullIf.HasValue && NullIf.Value == Value) val = DBNull.Value;
            return Add(FieldName, DataType, val, OverwriteIfExists);
        }
        public T AddQ(string FieldName, decimal Value, SqlDbType DataType = SqlDbType.Decimal, decimal? NullIf = null, bool OverwriteIfExists = false)
        {
            object val = Value;
            if (NullIf.HasValue && NullIf.Value == Value) val = DBNull.Value;
            return Add(FieldName, DataType, val, OverwriteIfExists);
        }
        public T AddQ(string FieldName, DateTime? Value, SqlDbType DataType = SqlDbType.DateTime, bool IncludeTime = true, bool OverwriteIfExists = false)
        {
            return Add(FieldName, DataType, Value.ToSqlValue(!IncludeTime), OverwriteIfExists);
        }
        /// <summary>
        /// When True or False is not given, defaults follow the column type: Bit gives true/false,
        /// numeric types 1/0, string types "Y"/"N"; for other types the value stays null.
        /// </summary>
        public T AddQ(string FieldName, bool Value, SqlDbType DataType = SqlDbType.TinyInt, object True = null, object False = null, bool OverwriteIfExists = false)
        {
            if (True == null)
            {
                if (DataType == SqlDbType.Bit) True = true;
                else if (DataType.IsNumeric()) True = 1;
                else if (DataType.IsString()) True = "Y";
            }
            if (False == null)
            {
                if (DataType == SqlDbType.Bit) False = false;
                else if (DataType.IsNumeric()) False = 0;
                else if (DataType.IsString()) False = "N";
            }
            object val = Value ? True : False;
            return Add(FieldName, DataType, val, OverwriteIfExists);
        }
        /// <summary>
        /// Defaults to an Int field named "ID"; it is serialized with the items.
        /// </summary>
        public Field PrimaryKey { get; set; } = Field.New("ID", SqlDbType.Int, "").initPK(false, false, false);
        public FieldCollection() : base() { }
        public FieldCollection(IEnumerable<T> InitialValues) : this() { AddRange(InitialValues); }

        /// <summary>
        /// Stores the inner item list and PrimaryKey; the collection's keys are not stored.
        /// </summary>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("Items", Items, Items.GetType());
            info.AddValue("PrimaryKey", PrimaryKey, typeof(BrareNex.Common.Data.Field));
        }

        /// <summary>
        /// Rebuilds through AddRange so each item's key is derived again from its FieldName.
        /// </summary>
        public FieldCollection(SerializationInfo info, StreamingContext context) : this()
        {
            AddRange((IList<T>)info.GetValue("Items", Items.GetType()));
            PrimaryKey = (BrareNex.Common.Data.Field)info.GetValue("PrimaryKey", typeof(Field));
        }
    }

    /// <summary>
    /// A filter held either as flat SQL text (sb) or as a WhereClauseBuilder, plus the parameters
    /// the text refers to.
    /// </summary>
    [Serializable()]
    public class WhereClause
    {
        public enum ModeEnum : byte { Flat, Complex }
        /// <summary>
        /// Null after ReplaceFilter in Complex mode, which makes FilterString return null.
        /// </summary>
        internal System.Text.StringBuilder sb = null;
        public string FilterString { get { return sb?.ToString(); } set { sb = new System.Text.StringBuilder(RemoveWhere(value)); } }
        internal WhereClauseBuilder _Builder = new WhereClauseBuilder();
        public WhereClauseBuilder Builder { get { return _Builder; } }
        /// <summary>
        /// Complex means the builder has fields; UpdateSqlCommand and ToInlineSQL then work on a
        /// Flat copy instead of this object.
        /// </summary>
        public bool IsComplex { get { return Builder != null && Builder.Fields.Count > 0; } }
        public FieldCollection<BrareNex.Libraries.DataFieldBase> Parameters { get; } = new FieldCollection<BrareNex.Libraries.DataFieldBase>();
        public Dictionary<string, object> Options { get; internal set; } = new Dictionary<string, object>();
        public QueryHintEnum QueryHint { get; set; } = QueryHintEnum.none;
        public WhereClause(string InitialSql = "")
        {
            FilterString = InitialSql;
        }
        public WhereClause(SqlCommand cmd) : this("")
        {
            Append(cmd);
        }
        /// <summary>
        /// Complex mode shares the source's builder object; Flat mode replays each builder field
        /// into this instance through Field.Build.
        /// </summary>
        public WhereClause(WhereClause From, ModeEnum Mode = ModeEnum.Flat) : this("")
        {
            Options = From.Options;
            if (Mode == ModeEnum.Complex)
            {
                _Builder = From.Builder;
                if (From.sb != null) FilterString = From.FilterString;
            }
            else
            {
                // The source's own text is kept only when it has no builder fields.
                if (!From.IsComplex) FilterString = From.FilterString;
                for (int i = 0; i < From.Builder.Fields.Count; i++)
                {
                    Append(From.Builder.Fields[i]);
                }
            }
            Parameters.AddRange(From.Parameters);
            // Options ends up as a separate copy, so changes to it do not reach the source.
            Options = new Dictionary<string, object>(From.Options);
        }
        /// <summary>
        /// Options is taken as the builder's dictionary itself, not a copy, and sb starts empty in
        /// both modes.
        /// </summary>
        public WhereClause(WhereClauseBuilder From, ModeEnum Mode = ModeEnum.Complex)
        {
            Options = From.Options;
            if (Mode == ModeEnum.Complex)
            {
                _Builder = From;
                sb = new System.Text.StringBuilder();
            }
            else
            {
                sb = new System.Text.StringBuilder();
                for (int i = 0; i < From.Fields.Count; i++)
                {
                    From.Fields[i].Build(this);
                }
            }
        }

        /// <summary>
        /// Joins a fragment onto the existing text, optionally in brackets.
        /// </summary>
        public void Append(string OtherSql, string Joiner = "AND", bool AppendInBrackets = false)
        {
            string B = "";
            string EB = "";
            if (AppendInBrackets)
            {
                B = "(";
                EB = ")";
            }
            // The joiner is added only when text already exists and the fragment is not empty:
            // with sb "a=1", Append("b=2", "OR", true) gives "a=1 OR (b=2)".
            if (sb.Length > 0 && !OtherSql.IsEmpty()) B = " " + Joiner.Trim() + " " + B;
            sb.Append(B + OtherSql.Trim() + EB);
        }
        public void Append(WhereClause Other, string Joiner = "AND", bool AppendInBrackets = false)
        {
            Append(Other.FilterString, Joiner, AppendInBrackets);
            if (Other.Parameters.Count > 0)
                Parameters.AddRange(Other.Parameters);
        }
        /// <summary>
        /// Takes the text after the first "where " (case-insensitive); a command without WHERE is
        /// used whole only if it contains neither "select " nor " from ", otherwise its text is
        /// dropped.
        /// </summary>
        public void Append(SqlCommand cmd, string Joiner = "AND", bool AppendInBrackets = false)
        {
            string strIn = cmd.CommandText.Trim();
            if(!strIn.IsEmpty())
            {
                int StartWithClause = strIn.ToLower().IndexOf("where ");
                if(StartWithClause >= 0) Append(strIn.Substring(StartWithClause + "where ".Length).Trim(), Joiner, AppendInBrackets);
                else if (!strIn.ToLower().Contains("select ") && !strIn.ToLower().Contains(" from ")) Append(strIn, Joiner, AppendInBrackets);
            }
            // Parameters are copied even when the text was dropped; a name already present makes
            // Add throw.
            for (int i = 0; i < cmd.Parameters.Count; i++)
            {
                Parameters.Add(cmd.Parameters[i].ParameterName, cmd.Parameters[i].SqlDbType, cmd.Parameters[i].Value);
            }
        }
        public void Append(WhereClauseBuilder.Field Field)
        {
            Field.Build(this);
        }
        public void Append(WhereClauseBuilder Bldr, string Joiner = "AND", bool AppendBrackets = false)
        {
            Append(Bldr.Build(ModeEnum.Complex), Joiner, AppendBrackets);
        }
        /// <summary>
        /// Complex mode installs the builder and clears the text; Flat mode starts a fresh builder
        /// and text and appends the builder's built result.
        /// </summary>
        public void ReplaceFilter(WhereClauseBuilder With, ModeEnum Mode = ModeEnum.Complex)
        {
            if (Mode == ModeEnum.Complex)
            {
                _Builder = With;
                sb = null;
            }
            else
            {
                _Builder = new WhereClauseBuilder();
                sb = new System.Text.StringBuilder();
                Append(With);
            }
        }
        /// <summary>
        /// Appends the filter and its parameters to an existing command.
        /// </summary>
        public void UpdateSqlCommand(SqlCommand cmd, string PrefixWith = "WHERE")
        {
            if (IsComplex)
            {
                WhereClause wh = new WhereClause(this, ModeEnum.Flat);
                wh.UpdateSqlCommand(cmd, PrefixWith);
            }
            else
            {
                if (sb?.Length > 0)
                {
                    string val = sb.ToString();
                    // PrefixWith is added only when the command text does not already end with it.
                    // A WHERE prefix joins the filter bare, while any other joiner wraps it in
                    // brackets: "... WHERE (x=1)" plus filter "a=@a" with "AND" gives "... WHERE
                    // (x=1) AND (a=@a)".
                    if (!PrefixWith.IsEmpty() && !cmd.CommandText.Trim().ToLower().EndsWith(PrefixWith.ToLower().Trim())) cmd.CommandText += " " + PrefixWith + " ";
                    cmd.CommandText += PrefixWith?.Trim().ToUpper() == "WHERE" ? val : "(" + val + ")";
                }
                // Parameters are added even when there is no filter text.
                cmd.Parameters.AddRange(Parameters.Select(item => item.GetParameter(true)).ToArray());
            }
        }

        /// <summary>
        /// Builds "SELECT Fields FROM object", adds WITH (hint) when one is set, then ExtraFilter
        /// in brackets. If ExtraFilter is present the clause's own filter is ANDed onto it;
        /// otherwise the filter follows WHERE. ORDER BY comes last.
        /// </summary>
        public SqlCommand ToSqlCommand(string SelectFromObject, SqlConnection cn, SqlTransaction trans = null, string Fields = "*", string ExtraFilter = "", string OrderBy = "")
        {
            SqlCommand cmd = new SqlCommand("SELECT " + Fields + " FROM " + SelectFromObject, cn, trans);
            if(QueryHint != QueryHintEnum.none) cmd.CommandText += " WITH (" + QueryHint.ToString() + ")";
            string JoinWith = "WHERE";
            if (!ExtraFilter.IsEmpty())
            {
                cmd.CommandText += " WHERE (" + ExtraFilter + ")";
                JoinWith = "AND";
            }
            UpdateSqlCommand(cmd, JoinWith);
            if (!OrderBy.IsEmpty()) cmd.CommandText += " ORDER BY " + OrderBy;
            return cmd;
        }
        /// <summary>
        /// Strips a leading "where ", then a leading "and ", a trailing " and", a leading "or " and
        /// a trailing " or"; for example "where and x=1" becomes "x=1".
        /// </summary>
        private string RemoveWhere(string value)
        {
            value = value.Trim();
            if (value.ToLower().StartsWith("where ")) value = value.Substring("where ".Length);
            if (value.ToLower().StartsWith("and ")) value = value.Substring("and ".Length);
            value = value.EndsWithRemove(" and");
            if (value.ToLower().StartsWith("or ")) value = value.Substring("or ".Length);
            value = value.EndsWithRemove(" or");
            return value;
        }
        /// <summary>
        /// Produces SQL with each parameter's literal written into the text in place of its name.
        /// </summary>
        public virtual string ToInlineSQL()
        {
            if (IsComplex)
            {
                WhereClause f = new WhereClause(this);
                return f.ToInlineSQL();
            }
            else
            {
                StringBuilder sql = new StringBuilder(FilterString);
                for (int cn = 0; cn < Parameters.Count; cn++)
                {
                    // NULL is kept for null parameters; strings are quoted with single quotes
                    // doubled, dates are written as 'yyyy-MM-dd HH:mm:ss', and decimals have
                    // commas changed to dots.
                    string val = "NULL";
                    if (Parameters[cn].IsNull) { }
                    else if (Parameters[cn].DataType.IsString()) val = "'" + Parameters[cn].Value.ToString().Replace("'", "''") + "'";
                    else if (Parameters[cn].DataType.IsDateTime()) val = "'" + ((DateTime)Parameters[cn].Value).ToString("yyyy-MM-dd HH:mm:ss") + "'";
                    else if (Parameters[cn].DataType.IsDecimal()) val = Parameters[cn].Value.ToString().Replace(",", ".");
                    else val = Parameters[cn].Value.ToString();
                    string fname = Parameters[cn].FieldName;
                    if (!fname.StartsWith("@")) fname = "@" + fname;
                    // The lookahead stops a name from matching inside a longer one, so replacing
                    // @Id leaves @IdType untouched.
                    sql = new StringBuilder(Regex.Replace(sql.ToString(), Regex.Escape(fname) + @"(?![\w@$#])", m => val));
                };
                return sql.ToString();
            }
        }
        /// <summary>
        /// Wraps this clause in a DataListRequest in Complex mode with the given sort and fields.
        /// </summary>
        public DataListRequest ToDataListRequest(string SortOrder = "-1", string Fields = "*")
        {
            return new DataListRequest(this, ModeEnum.Complex, SortOrder, Fields);
        }
    }
    /// <summary>
    /// A WhereClause plus the settings needed to list rows from a DatabaseTable; SortOrder "-1"
    /// means use the table's DefaultSort.
    /// </summary>
    [Serializable]
    public class DataListRequest : WhereClause
    {
        public int Source { get; set; } = -1;
        public string SortOrder { get; set; } = "-1";
        public int TimeoutDuration { get; set; } = 120;
        public short GetFrom { get; set; } = -1;
        public List<string> FieldList { get; set; } = new List<string>();
        public bool UseCompression { get; set; } = true;

        /// <summary>
        /// "" or "*" leaves FieldList empty, which GetFields reads as "*"; other input is split on
        /// commas and the entries are not trimmed.
        /// </summary>
        private void SetFields(string Fields = "*")
        {
            FieldList.Clear();
            if (!Fields.Trim().ToLower().IsIn("", "*")) FieldList.AddRange(Fields.Split(new string[] { "," }, StringSplitOptions.RemoveEmptyEntries));
        }
        /// <summary>
        /// Returns "*" when FieldList is empty or any collected name is "*", and otherwise returns
        /// the collected names joined with ", ".
        /// </summary>
        private string GetFields(DatabaseTable dt)
        {
            string fldList = "*";
            if (FieldList?.Count > 0)
            {
                List<string> flds = new List<string>();
                flds.AddUniqueRange(FieldList);
                // A "-1" entry is replaced by the table's lookup fields.
                if (flds.Contains("-1"))
                {
                    flds.Remove("-1");
                    flds.AddUniqueRange(dt.GetFieldsForLookup());
                }
                // The table's required select fields are added unless Options holds a nonzero
                // "IgnoreRequiredFields".
                if (dt.RequiredSelectFields?.Count > 0 && Options.Get("IgnoreRequiredFields", (object)0).ToInt16((short)0) == 0) flds.AddUniqueRange(dt.RequiredSelectFields);
                if (!flds.Contains("*")) fldList = String.Join(", ", flds.ToArray());
            }
            return fldList;
        }
        public DataListRequest(string strFilter = "", string strSort = "-1", string strFields = "*") : base(strFilter)
        {
            SortOrder = strSort;
            SetFields(strFields);
        }
        /// <summary>
        /// FieldList and SortOrder come from the arguments, not from the source clause.
        /// </summary>
        public DataListRequest(WhereClause From, ModeEnum Mode = ModeEnum.Complex, string strSort = "-1", string Fields = "*") : base(From, Mode)
        {
            SortOrder = strSort;
            SetFields(Fields);
        }
        public DataListRequest(DataListRequest From, ModeEnum Mode = ModeEnum.Flat) : base(From, Mode)
        {
            Source = From.Source;
            GetFrom = From.GetFrom;
            // FieldList is the same list instance as the source's, so clearing or adding fields
            // affects both requests.
            FieldList = From.FieldList;
            SortOrder = From.SortOrder;
            TimeoutDuration = From.TimeoutDuration;
            UseCompression = From.UseCompression;
        }

        public DataListRequest(WhereClauseBuilder From, ModeEnum Mode = ModeEnum.Complex) : base(From, Mode) { }
        /// <summary>
        /// Complex requests are first turned into a Flat copy and built from it.
        /// </summary>
        public SqlCommand ToSqlCommand(DatabaseTable dt, SqlConnection cn, SqlTransaction trans = null)
        {
            if (IsComplex)
            {
                DataListRequest f = new DataListRequest(this, ModeEnum.Flat);
                return f.ToSqlCommand(dt, cn, trans);
            }
            string fldList = GetFields(dt);
            // The table's RequiredFilter is passed as ExtraFilter, so this request's filter is
            // ANDed after it; an unset sort falls back to dt.DefaultSort.
            SqlCommand cmd = ToSqlCommand(dt.ToString(GetFrom), cn, trans, fldList, dt.RequiredFilter, SortOrder != "-1" ? SortOrder : dt.DefaultSort);
            cmd.CommandTimeout = TimeoutDuration;

            return cmd;
        }
        /// <summary>
        /// Text counterpart of ToSqlCommand, with parameter values written inline.
        /// </summary>
        public string ToInlineSQL(DatabaseTable dt)
        {
            DataListRequest f = IsComplex ? new DataListRequest(this, ModeEnum.Flat) : this;

            string fldList = GetFields(dt);
            StringBuilder sb = new StringBuilder("SELECT " + fldList + " FROM " + dt.ToString(GetFrom));
            if(QueryHint != QueryHintEnum.none) sb.Append(" WITH (" + QueryHint.ToString() + ")");
            string Where = f.ToInlineSQL().OnReplaceWith("-1", dt.DefaultFilter);
            // The required filter and this filter are bracketed and ANDed when both exist; a lone
            // filter follows WHERE without brackets.
            if (!dt.RequiredFilter.IsEmpty() && !Where.IsEmpty()) sb.Append(" WHERE (" + dt.RequiredFilter + ") AND (" + Where + ")");
            else if (!dt.RequiredFilter.IsEmpty()) sb.Append(" WHERE (" + dt.RequiredFilter + ")");
            else if (!Where.IsEmpty()) sb.Append(" WHERE " + Where);
            // A SortOrder of "-1" falls back to the table's DefaultSort, and ORDER BY is omitted
            // when both are empty.
            string OrderBy = SortOrder != "-1" ? SortOrder : dt.DefaultSort;
            if (!OrderBy.IsEmpty()) sb.Append(" ORDER BY " + OrderBy);
            return sb.ToString();
        }
    }
}
