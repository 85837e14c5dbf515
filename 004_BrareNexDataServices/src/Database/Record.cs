using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using BrareNex.Common.Extensions;
using BrareNex.DataServices.Attributes;
using BrareNex.DataServices.DataHelpers;
using BrareNex.Libraries;
using BrareNex.Libraries.ServerObjects;

namespace BrareNex.DataServices.Database
{
    /// <summary>
    /// The column values of one IRecord object, read through the field attributes on its
    /// properties, and the insert or update that writes them to its table.
    /// </summary>
    public class Record
    {
        public IRecord Item { get; }
        public DataRecordAttribute TableInfo { get; }
        public KeyedCollection<string, DataFieldBase> Fields { get; } = new KeyedCollection<string, DataFieldBase>(StringComparer.OrdinalIgnoreCase);

        private readonly Dictionary<string, BaseFieldAttribute> Attrs = new Dictionary<string, BaseFieldAttribute>(StringComparer.OrdinalIgnoreCase);
        private PropertyInfo PkProperty = null;
        private BaseFieldAttribute PkFieldAttr = null;
        private PrimaryKeyAttribute PkAttr = null;

        /// <summary>
        /// A property that fails to convert throws, unless SuppressErrors or the class's
        /// DataRecordAttribute.SuppressErrors is set; it is then left out.
        /// </summary>
        public Record(IRecord Item, bool SuppressErrors)
        {
            this.Item = Item;
            TableInfo = Item.GetType().GetCustomAttribute<DataRecordAttribute>();
            bool Suppress = SuppressErrors || (TableInfo != null && TableInfo.SuppressErrors);

            foreach (var (Prop, Attr) in FieldProperties(Item.GetType()))
            {
                try
                {
                    object v = Prop.GetValue(Item);
                    string Name = Attr.FieldName.OnEmpty(Prop.Name);
                    AddField(Name, Attr, Attr.GetValue(v));
                    // A range fills two columns: From under FieldName, To under ToFieldName.
                    if (Attr is BaseRangeFieldAttribute Range) AddField(Range.ToFieldName, Attr, Range.GetToValue(v));
                    var Pk = Prop.GetCustomAttribute<PrimaryKeyAttribute>();
                    if (Pk != null) { PkProperty = Prop; PkFieldAttr = Attr; PkAttr = Pk; }
                }
                catch (Exception) when (Suppress) { }
            }

            // A record that extracts its own values has the last word on them.
            if (Item is IRecordExt Ext)
            {
                foreach (var Fld in Ext.z_ExtractValues(true))
                {
                    if (Fields.Contains(Fld.FieldName)) Fields.Remove(Fld.FieldName);
                    Fields.Add(Fld);
                }
            }
        }

        private void AddField(string Name, BaseFieldAttribute Attr, object Value)
        {
            Fields.Add(new DataFieldBase(Name, Attr.DataType, Value));
            Attrs[Name] = Attr;
        }

        private static IEnumerable<(PropertyInfo, BaseFieldAttribute)> FieldProperties(Type t)
        {
            return t.GetProperties(BindingFlags.Public | BindingFlags.Instance)
                .Select(p => (p, p.GetCustomAttribute<BaseFieldAttribute>(true)))
                .Where(x => x.Item2 != null);
        }

        private string PkFieldName(DatabaseTable Info)
        {
            if (PkProperty != null) return PkFieldAttr.FieldName.OnEmpty(PkProperty.Name);
            return Info != null ? Info.fldPK.FieldName : "ID";
        }

        /// <summary>
        /// New when the key is null or holds PrimaryKeyAttribute.ValueIfNew (-1 by default).
        /// </summary>
        private bool IsNew(DatabaseTable Info)
        {
            string Pk = PkFieldName(Info);
            if (!Fields.Contains(Pk)) return true;
            object v = Fields[Pk].Value;
            return v.IsNull() || v.ToInt64(0L) == (PkAttr ?? new PrimaryKeyAttribute()).ValueIfNew;
        }

        /// <summary>
        /// A field is written when its attribute has Save set, or SaveOnNewOnly on an insert.
        /// Fields added without an attribute, such as parent keys, are always written.
        /// </summary>
        private bool Saves(DataFieldBase Fld, bool NewRecord)
        {
            if (!Attrs.TryGetValue(Fld.FieldName, out var Attr)) return true;
            return Attr.Save || (NewRecord && Attr.SaveOnNewOnly);
        }

        /// <summary>
        /// The UPDATE by primary key, or for a new record the INSERT followed by a SELECT of the
        /// new key: SCOPE_IDENTITY() for an AutoNumber key, MAX + 1 (at least MinimumGeneratedPK)
        /// for GeneratePK, else the key as given.
        /// </summary>
        public CommandBuilder ToCommandBuilder(DatabaseTable Info)
        {
            string Table = Info != null ? Info.ToString(0) : (TableInfo != null ? TableInfo.TableName : "");
            string Pk = PkFieldName(Info);
            var PkOpt = PkAttr ?? new PrimaryKeyAttribute();
            bool NewRecord = IsNew(Info);
            var Flds = Fields.Where(f => Saves(f, NewRecord) && !string.Equals(f.FieldName, Pk, StringComparison.OrdinalIgnoreCase)).ToList();
            var cb = new CommandBuilder(Table);

            if (!NewRecord)
            {
                Flds.Add(Fields[Pk]);
                cb.Add($"UPDATE {{0}} SET {string.Join(", ", Flds.Take(Flds.Count - 1).Select(f => $"{f.FieldName} = @{f.FieldName}"))} WHERE {Pk} = @{Pk}", Flds.ToArray());
            }
            else if (PkOpt.GeneratePK)
            {
                cb.Add($"DECLARE @NewPK int = (SELECT ISNULL(MAX({Pk}), 0) + 1 FROM {{0}})", null);
                cb.Add("IF @NewPK < @MinimumPK SET @NewPK = @MinimumPK", new[] { new DataFieldBase("MinimumPK", SqlDbType.Int, PkOpt.MinimumGeneratedPK) });
                cb.Add($"INSERT INTO {{0}} ({string.Join(", ", new[] { Pk }.Concat(Flds.Select(f => f.FieldName)))}) VALUES ({string.Join(", ", new[] { "@NewPK" }.Concat(Flds.Select(f => "@" + f.FieldName)))})", Flds.ToArray());
                cb.Add("SELECT @NewPK", null);
            }
            else
            {
                if (!PkOpt.AutoNumber && Fields.Contains(Pk)) Flds.Insert(0, Fields[Pk]);
                cb.Add($"INSERT INTO {{0}} ({string.Join(", ", Flds.Select(f => f.FieldName))}) VALUES ({string.Join(", ", Flds.Select(f => "@" + f.FieldName))})", Flds.ToArray());
                cb.Add(PkOpt.AutoNumber ? "SELECT CAST(SCOPE_IDENTITY() AS int)" : $"SELECT @{Pk}", null);
            }
            return cb;
        }

        /// <summary>
        /// Writes the record and, after an insert, sets the new key back on the object.
        /// </summary>
        public void UpdateDatabase(DatabaseTable Info, SqlContext ctx)
        {
            bool NewRecord = IsNew(Info);
            var cmd = ToCommandBuilder(Info).ToSqlCommand(ctx.Connection, ctx.Transaction);
            object NewKey = cmd.ExecuteScalar();
            if (NewRecord && PkProperty != null && !NewKey.IsNull()) PkFieldAttr.SetValue(Item, PkProperty, NewKey);
        }

        private bool Exports(DataFieldBase Fld) => !Attrs.TryGetValue(Fld.FieldName, out var Attr) || Attr.AllowExport;

        public static DataTable ObjectsToTable(IEnumerable<IRecord> Items, string TableName)
        {
            var Recs = Items.Select(i => new Record(i, false)).ToList();
            if (TableName.IsEmpty() && Recs.Count > 0 && Recs[0].TableInfo != null) TableName = Recs[0].TableInfo.TableName;
            var Tbl = new DataTable(TableName ?? "");
            foreach (var Rec in Recs)
            {
                var Fs = Rec.Fields.Where(Rec.Exports).ToList();
                foreach (var f in Fs)
                    if (!Tbl.Columns.Contains(f.FieldName)) Tbl.Columns.Add(f.FieldName, f.DataType.ToSystemType());
                var Row = Tbl.NewRow();
                foreach (var f in Fs) Row[f.FieldName] = f.Value ?? DBNull.Value;
                Tbl.Rows.Add(Row);
            }
            return Tbl;
        }

        public static DataTable ObjectToTable(IRecord Item, string TableName)
        {
            return ObjectsToTable(new[] { Item }, TableName);
        }

        /// <summary>
        /// Sets each attributed property from the row, through its attribute's SetValue.
        /// </summary>
        public static void Populate(DataRow Row, IRecord Item, bool SuppressErrors)
        {
            var Info = Item.GetType().GetCustomAttribute<DataRecordAttribute>();
            bool Suppress = SuppressErrors || (Info != null && Info.SuppressErrors);
            foreach (var (Prop, Attr) in FieldProperties(Item.GetType()))
            {
                try { Attr.SetValue(Item, Prop, Row); }
                catch (Exception) when (Suppress) { }
            }
        }
    }
}
