using System.Collections.Generic;
using System.Linq;
using BrareNex.Libraries;

namespace BrareNex.Common.Extensions
{
    /// <summary>
    /// Lists, dictionaries and keyed collections.
    /// </summary>
    public static class CollectionsExt
    {
        /// <summary>Each text in lower case.</summary>
        public static List<string> ToLower(this IEnumerable<string> Items) => Items.Select(s => s?.ToLower()).ToList();

        /// <summary>Each text trimmed; RemoveEmpty drops the blank ones.</summary>
        public static List<string> Trim(this IEnumerable<string> Items, bool RemoveEmpty) =>
            Items.Select(s => (s ?? "").Trim()).Where(s => !RemoveEmpty || s != "").ToList();

        /// <summary>Adds the items that the list does not hold yet.</summary>
        public static void AddUniqueRange<T>(this List<T> List, IEnumerable<T> Items)
        {
            if (Items == null) return;
            foreach (T item in Items)
                if (!List.Contains(item)) List.Add(item);
        }

        /// <summary>The value of Key, or Default when the dictionary has no such key.</summary>
        public static TValue Get<TKey, TValue>(this Dictionary<TKey, TValue> Dict, TKey Key, TValue Default) =>
            Dict != null && Key != null && Dict.TryGetValue(Key, out TValue value) ? value : Default;

        /// <summary>
        /// Puts each item into the SubItems of the item its ParentKey names and returns the root items. Items whose
        /// parent is not in the list are roots when OrphansAsRoots, else they are left out.
        /// </summary>
        public static KeyedCollection<string, ComboTreeItem> BuildTree(this KeyedCollection<string, ComboTreeItem> Items, bool OrphansAsRoots)
        {
            var roots = new KeyedCollection<string, ComboTreeItem>();
            foreach (ComboTreeItem item in Items.ToList())
            {
                bool hasParentKey = !string.IsNullOrEmpty(item.ParentKey) && item.ParentKey != item.KeyForItem;
                if (hasParentKey && Items.Contains(item.ParentKey))
                {
                    var subs = Items[item.ParentKey].SubItems;
                    if (!subs.Contains(item.KeyForItem)) subs.Add(item);
                }
                else if (!hasParentKey || OrphansAsRoots)
                    roots.Add(item);
            }
            return roots;
        }
    }
}
