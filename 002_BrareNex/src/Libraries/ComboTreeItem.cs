using BrareNex.Common;
using BrareNex.Common.Extensions;
using System;
using System.Data;


namespace BrareNex.Libraries
{

    /// <summary>
    /// Hierarchical/tree version of ComboItem.  Used to populate ComboBox, DropList etc.
    /// </summary>
    [Serializable()]
    public class ComboTreeItem : ComboItem
    {
        /// <summary>
        /// Items default to selectable; the table constructor lets callers mark header rows that
        /// group children but cannot be picked.
        /// </summary>
        public bool Selectable { get; set; } = true;
        public string KeyPrefix { get; set; } = "";
        public string ParentKey { get; set; } = "";

        /// <summary>
        /// The prefix keeps keys from different source tables apart when several tables feed one
        /// tree, e.g. prefix "D" and id 5 give "D5".
        /// </summary>
        public override string KeyForItem
        {
            get => $"{KeyPrefix}{base.KeyForItem}";
        }
        public KeyedCollection<string, ComboTreeItem> SubItems { get; set; } = new KeyedCollection<string, ComboTreeItem>();

        public ComboTreeItem() : base() { }
        public ComboTreeItem(int id, string code, string text) : base(id, code, text) { }
        public ComboTreeItem(int id, string text) : this(id, "", text) { }
        public ComboTreeItem(string code, string text) : this(-1, code, text) { }
        public ComboTreeItem(DataRow Row, string fldID, string fldText, string fldExtra = "") : base(Row, fldID, fldText, fldExtra) { }
        public ComboTreeItem(ComboItem Src) : base(Src) { }
        /// <summary>
        /// ParentPrefix must match the KeyPrefix used for the parent rows, or the child's ParentKey
        /// will not match any item key.
        /// </summary>
        public ComboTreeItem(DataRow Row, string fldID, string fldText, string fldParent, string ParentPrefix, string KeyPrefix = "", bool Selectable = true) 
            : base(Row, fldID, fldText, "")
        {
            this.Selectable = Selectable;
            this.KeyPrefix = KeyPrefix;
            // A null or absent parent column leaves ParentKey empty, so the item is treated as a
            // root.
            if (!fldParent.IsEmpty() && !Row[fldParent].IsNull()) ParentKey = $"{ParentPrefix}{Row[fldParent]}";
        }


        // Returns HIERARCHICAL collection - i.e. ONLY ROOT ITEMS (which contain sub-items within them).  
        //     This allows some XML serializers to work correctly... (the .NET serializer can handle the nested child items within the parents)
        // or flat list if using ReturnFlatList.
        // 'ItemCreatedHandler' delegate can be used to optionally (set Cancel to true) exclude a row 
        public static KeyedCollection<string, ComboTreeItem> Populate(DataTable tblCombined, string fldID, string fldText, string fldParentID, bool ReturnFlatList = false, 
                                                                      Action<ObjectEventArgs<ComboTreeItem, DataRow>> ItemCreatedHandler = null)
        {
            KeyedCollection<string, ComboTreeItem> itms = new KeyedCollection<string, ComboTreeItem>();
            for(int x=0; x<tblCombined.Rows.Count; x++) {
                DataRow dr = tblCombined.Rows[x];
                // No prefixes are applied here, so parent values must equal the parent items' own
                // keys as produced in Code_or_ID mode.
                var newItm = new ComboTreeItem(dr, fldID, fldText, fldParentID, "", "", true) 
                    { KeyMode = ComboKeyModeEnum.Code_or_ID};
                var newItmDelegateArgs = new ObjectEventArgs<ComboTreeItem, DataRow>(newItm, dr);
                // The handler runs before the add, so it can edit the item or set Cancel to drop
                // the row.
                if (ItemCreatedHandler != null) ItemCreatedHandler(newItmDelegateArgs);
                if(!newItmDelegateArgs.Cancel) itms.Add(newItm);
            }
            // BuildTree is not applied to the flat list; items keep ParentKey but SubItems stay
            // empty.
            if (ReturnFlatList) return itms;
            else return itms.BuildTree(true);
        }



        // Populate a flat list from the table; parent keys are set on each item, but no tree is built
        public static void Populate(System.Collections.Generic.IList<ComboTreeItem> Items, DataTable Tbl, string fldID, string fldText, string fldParent, string ParentPrefix,
                                    string KeyPrefix, bool Selectable = true, Action<ObjectEventArgs<ComboTreeItem, DataRow>> ItemCreatedHandler = null)
        {
            // Items are appended to the caller's list, so calling this once per table with
            // different prefixes merges several tables into one list.
            for (int x = 0; x < Tbl.Rows.Count; x++)
            {
                DataRow dr = Tbl.Rows[x];
                var newItm = new ComboTreeItem(dr, fldID, fldText, fldParent, ParentPrefix, KeyPrefix, Selectable) { KeyMode = ComboKeyModeEnum.Code_or_ID};
                var newItmDelegateArgs = new ObjectEventArgs<ComboTreeItem, DataRow>(newItm, dr);
                if (ItemCreatedHandler != null) ItemCreatedHandler(newItmDelegateArgs);
                if (!newItmDelegateArgs.Cancel) Items.Add(newItm);
            }
        }


    }
}
