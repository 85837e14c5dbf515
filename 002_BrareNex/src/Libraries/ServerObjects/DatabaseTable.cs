using BrareNex.Common.Data;
using BrareNex.Common.Extensions;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using System.Text;

namespace BrareNex.Libraries.ServerObjects
{
    /// <summary>
    /// Class that has information for a table (or view), used to build select, lookup and delete SQL.
    /// </summary>
    [Serializable()]
    public class DatabaseTable: BrareNex.Libraries.IIndexableObject<string>
    {
        /// <summary>
        /// Assigns a name to the object
        /// </summary>
        public string TableName { get; set; } = "";


        public List<string> ViewNames { get; } = new List<string>();

        /// <summary>
        /// Use this if there is a setting / condition in the data that the table must always have, such as a ScenarioID which exists on both views
        /// </summary>
        public string RequiredFilter { get; set; } = "";

        public string DefaultFilter { get; set; } = "";
        public string DefaultSort { get; set; } = "";

        /// <summary>
        /// Holds the TableNo enum value in the generic subclass; KeyForItem calls ToString on it,
        /// so a null ID throws.
        /// </summary>
        public object ID { get; set; }

        public Field fldPK { get; } = new Field() { FieldName = "ID", DataType = SqlDbType.Int, Text = "Primary Key" };
        public Field fldDescription { get; } = new Field() { FieldName = "Description", DataType = SqlDbType.VarChar, Text = "Description" };

        public List<string> RequiredSelectFields { get; } = new List<string>();
        public string[] ExtraFieldsForLookup { get; set; } = null;

        public override string ToString() => ToString(-1);
        /// <summary>
        /// Index 0 is the base table and 1..n the views; requests past the end fall back to the
        /// last view, e.g. 5 with two views gives the second view.
        /// </summary>
        public string ToString(int GetFrom)
        {
            if(GetFrom < 0) GetFrom = DefaultToStringIndex < 0 ? 1 : DefaultToStringIndex;     // Default is view 1
            // With no views this clamps to 0, so the base table name is returned.
            if (GetFrom >= ViewNames.Count) GetFrom = ViewNames.Count;      // Base table is 0, so view 1 is the first view
            if (GetFrom > 0) return ViewNames[GetFrom - 1];
            else return TableName;
        }

        public object Tag { get; set; } = null;

        public string GetItemSQL(string ParamName = "@ID", bool ParamIsValue = false)
        {
            // Need to do extra work - handle when param is the ACTUAL value, (not a variable name.  Test for @PRefix) and quote it properly
            if (ParamIsValue)
            {
                // Only date and string keys get quoted and embedded quotes doubled; numeric values
                // are inserted as given.
                if ((fldPK.DataType.IsDateTime() || fldPK.DataType.IsString()) &&
                    !(ParamName.Length >= 2 && ParamName.StartsWith("'") && ParamName.EndsWith("'") && !ParamName.Substring(1, ParamName.Length - 2).Replace("''", "").Contains("'")))
                {
                    // Fix quoting problems...
                    ParamName = "'" + ParamName.Replace("'", "''") + "'";
                }
            }


            if (SelectItemSql.IsEmpty())
                return $"SELECT * FROM {ToString()} WHERE ({fldPK.FieldName} = {ParamName})";
            // A custom SelectItemSql must use the literal token @ID, which is replaced by the
            // parameter name or value.
            return SelectItemSql.Replace("@ID", ParamName);
        }

        public List<string> GetFieldsForLookup()
        {
            List<string> ret = new List<string> { fldPK.FieldName };
            if (!fldDescription.FieldName.IsEmpty()) ret.Add(fldDescription.FieldName);
            // Add in extra fields...
            if (ExtraFieldsForLookup != null && ExtraFieldsForLookup.Length > 0) ret.AddRange(ExtraFieldsForLookup);

            // NOW check for * ...   If the list has * in it,or  list has no fields...  Return default of * - all fields...
            if (ret.Contains("*") || ret.Count <= 1)
            {
                ret.Clear();
                ret.Add("*");
            }
            return ret;
        }
        public string GetFieldsForLookup_AsString() => string.Join(", ", GetFieldsForLookup());


        /// <summary>
        /// Sets the default view / report.  Returns "" if no views.  Set replaces the item at index 0, or adds it if there are no views
        /// </summary>
        public string ViewName
        {
            get
            {
                if (ViewNames.Count > 0) return ViewNames[0];
                return "";
            }
            set
            {
                if (ViewNames.Count > 0) ViewNames[0] = value;
                else ViewNames.Add(value);
            }
        }

        [ObsoleteAttribute("Use GetItemSQL instead.  For compatibility to old vb.net class.", false)]
        public string GetItemSQL_Default() => GetItemSQL();

        /// <summary>
        /// Alters the primary key
        /// </summary>
        public Field SetPK(string FieldName, SqlDbType FldType = SqlDbType.Int, bool AllowInsert = false, bool GeneratePK = false)
        {
            fldPK.FieldName = FieldName;
            fldPK.DataType = FldType;
            fldPK.initPK(AllowInsert, GeneratePK);
            return fldPK;

        }

        /// <summary>
        /// The precheck counts rows matching the key plus ExtraWhere; a count other than
        /// SuccessValue aborts the delete.
        /// </summary>
        protected void SetDeletePrecheck(string ExtraWhere, bool CheckOnInactive = true, string ErrorMessage = "", int SuccessValue = 0)
        {
            DeletePrecheckSql = new DeletePrechecker(TableName, fldPK.FieldName, ExtraWhere, CheckOnInactive, ErrorMessage, SuccessValue);
        }

        [Serializable()]
        public class DeletePrechecker
        {
            public string SqlSelect { get; set; } = "";
            public int SuccessResult { get; set; } = 0;
            public bool CheckOnInactive { get; set; } = true;
            public string ErrorMessage { get; set; } = "Error deleting fixed / read-only record.";

            public void Init(string TableName, string fldPK, string ExtraWhere = "")
            {
                // The doubled braces leave a {0} placeholder that GeneratePrecheckSql fills with
                // the result variable name.
                SqlSelect = $"SELECT {{0}} = COUNT({fldPK}) FROM {TableName} WHERE ({fldPK} = @ID)";
                if (!ExtraWhere.IsEmpty()) SqlSelect += $" AND {ExtraWhere}";
            }

            public string GeneratePrecheckSql(bool IsDeleting = true)
            {
                // Check on inactive records can be DISABLED...
                if (!IsDeleting && !CheckOnInactive) return "";
                if (SqlSelect.IsEmpty()) return "";
                string PrecheckParam = $"@PrecheckResVal";
                StringBuilder sb = new StringBuilder($"DECLARE {PrecheckParam} int = 0\r\n");
                sb.AppendFormat(SqlSelect, PrecheckParam);
                sb.AppendLine();
                // ISNULL treats a missing result as 0, so with the default SuccessResult of 0 any
                // matching row blocks the operation.
                sb.AppendLine($"IF (ISNULL({PrecheckParam}, 0) <> {SuccessResult})\r\nBEGIN");
                // Concat method removes quotes from message - removes possible errors if the error message has quotes, etc...  Potential SQL injection prevention
                //  We won't be returning exceptions to the client anyway
                sb.AppendFormat("RAISERROR('{0}', 16, 1)\r\n", ErrorMessage.OnEmpty("Could not delete fixed / read-only record.").Replace("'", ""));                       
                sb.AppendLine("RETURN");
                sb.AppendLine("END");
                return sb.ToString();
            }

            public void InjectPrecheck(System.Data.SqlClient.SqlCommand cmd, bool IsDeleting = true)
            {
                // The precheck goes before the command text so RETURN stops the batch before the
                // original statements run.
                cmd.CommandText = GeneratePrecheckSql(IsDeleting) + cmd.CommandText;
            }

            public DeletePrechecker(string TableName, string fldPK, string ExtraWhere = "", bool CheckOnInactive = true, string Error = "", int SuccessValue = 0)
            {
                Init(TableName, fldPK, ExtraWhere);
                this.CheckOnInactive = CheckOnInactive;
                SuccessResult = SuccessValue;
                if (!Error.IsEmpty()) ErrorMessage = Error;
            }
            public DeletePrechecker(string SqlSelect, bool CheckOnInactive = true, string Error = "", int SuccessValue = 0)
            { 
                this.SqlSelect = SqlSelect;
                this.CheckOnInactive = CheckOnInactive;
                SuccessResult = SuccessValue;
                if (!Error.IsEmpty()) ErrorMessage = Error;
            }
        }

        public DeletePrechecker DeletePrecheckSql { get; set;} = null;      
        public string SelectItemSql { get; set; } = "";
        public short DefaultToStringIndex { get; set; } = -1;

        /// <summary>
        ///  B/c we're usually dealing with an enum of all the tables, this is just a default constructor - it SHOULD be completely ignored, but we at least need it for serialization...
        /// </summary>
        public DatabaseTable() { }

        /// <summary>
        /// Used for compatibility with indexable object.  Uses ID
        /// </summary>
        public virtual string KeyForItem { get => ID.ToString(); }
    }



    [Serializable()]
    public class DatabaseTable<TTableNo> : DatabaseTable, IIndexableObject<TTableNo> where TTableNo: struct
    {


        [Serializable()]
        public class RelatedTable
        {
            public TTableNo TableNo { get; set; }
            public bool AutoDelete { get; set; } = true;
            public string ForeignKey { get; set; } = "";
            public DatabaseTable<TTableNo> Table { get; set; } = null;      // Can be null (will just pull TableNo)

            public RelatedTable(TTableNo tableNo, bool autoDelete, string foreignKey = "", DatabaseTable<TTableNo> Tbl = null)
            {
                TableNo = tableNo;
                AutoDelete = autoDelete;
                ForeignKey = foreignKey;
                Table = Tbl;
            }
        }

        /// <summary>
        /// Direct table name reference as a DatabaseTable in order to manage all relationships
        /// </summary>
        public RelatedTable AddDependency(DatabaseTable<TTableNo> Table, bool AutoDelete = true, string ForeignKey = "")
        {
            RelatedTable rt = new RelatedTable(Table.TableNo, AutoDelete, ForeignKey, Table);
            Dependencies.Add(rt);
            return rt;
        }

        [ObsoleteAttribute("Use AddDependency() with TableRef instead", false)]
        public RelatedTable AddChildTable(DatabaseTable<TTableNo> Table, bool AutoDelete = true, string ForeignKey = "")
        {
            return AddDependency(Table, AutoDelete, ForeignKey);
        }

        [ObsoleteAttribute("Use AddDependency() with TableRef instead", false)]
        public RelatedTable AddChildTable(TTableNo TableNo, bool AutoDelete = true, string ForeignKey = "")
        {
            RelatedTable rt = new RelatedTable(TableNo, AutoDelete, ForeignKey, null);
            Dependencies.Add(rt);
            return rt;
        }

        protected virtual void GenerateDeleteStatement(StringBuilder sb, string ID)
        {
            // Copies the list so adding the table itself does not change Dependencies.
            List<RelatedTable> list = new List<RelatedTable>(Dependencies);
            int ValuesAdded = 0;
            // Self is added last so child rows are deleted before the parent row.
            list.Add(new RelatedTable(TableNo, true, "", this));        // Add self - we always want to delete...

            if (sb.Length > 0 && list.Count > 0) sb.Append(";");
            for (int i = 0; i < list.Count; i++)
            {
                // Entries without a table object, with AutoDelete off, or without a name are
                // skipped; AddChildTable by number alone never produces a delete.
                if (list[i].Table == null || !list[i].AutoDelete || list[i].Table.TableName.IsEmpty()) continue;

                string keyName = fldPK.FieldName;       // Use PK by default...
                // Compares case- and space-insensitively so a foreign key equal to the key name is
                // still treated as the key.
                if (!list[i].ForeignKey.IsEmpty() && list[i].ForeignKey.ToLower().Trim() != keyName.ToLower().Trim()) keyName = list[i].ForeignKey; // Optional - specify some other field

                if (ValuesAdded > 0) sb.Append(";");
                ValuesAdded += 1;
                sb.AppendFormat("DELETE FROM {0} WHERE ({1} = {2})", list[i].Table.TableName, keyName, ID);
            }
        }
        /// <summary>
        /// Given an input ID, return a full set of delete statements, including all dependent tables 
        /// </summary>
        public string GenerateDeleteStatement(object ID)
        {
            StringBuilder sb = new StringBuilder();
            string id = ID.ToString().Trim();

            // Add quotes for string type keys...
            if (fldPK.DataType.IsString() && !id.StartsWith("@")) id = "'" + id.Replace("'", "''") + "'";
            GenerateDeleteStatement(sb, id);
            return sb.ToString();
        }


        public DatabaseTable(TTableNo Nr, string tblName, string vwName = "", string vwName2 = "", string ReqFilter = "") : base()
        {
            TableNo = Nr;
            TableName = tblName;
            RequiredFilter = ReqFilter;
            fldPK.initPK(false, false);
            if (!vwName.IsEmpty()) ViewNames.Add(vwName);        // Try to default to the first value...
            if (!vwName2.IsEmpty()) ViewNames.Add(vwName2);
        }

        public DatabaseTable(TTableNo Nr, string TableName, bool HasView) : this(Nr, TableName, "", "", "")
        {
            if (HasView) ViewNames.Add($"{TableName}_v");
        }


        /// <summary>
        /// Provides references to assist with deletion...
        /// </summary>
        public List<RelatedTable> Dependencies { get; } = new List<RelatedTable>();

        /// <summary>
        /// List all tables
        /// </summary>
        public virtual List<DatabaseTable<TTableNo>> ListTables(bool IncludeSelf = true)
        {
            // Create an array of all the tables that we're working with..
            List<DatabaseTable<TTableNo>> ret = new List<DatabaseTable<TTableNo>>();
            // Get list of NESTED CLASSES
            var nestedClasses = GetType().GetNestedTypes(BindingFlags.Public | BindingFlags.NonPublic).Where(item => typeof(DatabaseTable<TTableNo>).IsAssignableFrom(item));
            // Each nested table class must have a public parameterless constructor, or
            // CreateInstance throws; nested tables are listed before this one.
            for(int i=0; i<nestedClasses.Count(); i++)
            {
                DatabaseTable<TTableNo> dt = (DatabaseTable<TTableNo>)Activator.CreateInstance(nestedClasses.ElementAt(i));
                ret.AddRange(dt.ListTables(true));
            }
            if (IncludeSelf) ret.Add(this);
            return ret;
        }
        public TTableNo TableNo
        {
            get
            {
                // ID must hold a TTableNo; unboxing another type throws InvalidCastException.
                return (TTableNo)ID;
            }
            set
            {
                ID = value;
            }
        }
        TTableNo IIndexableObject<TTableNo>.KeyForItem { get => TableNo; }
    }
}
