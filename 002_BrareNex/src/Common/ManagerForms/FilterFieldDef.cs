/*
 * Describes one filterable field: its name, filter type, whether it is required, which values
 * start checked, and per-value styles. It is keyed by field name so it can be found in keyed
 * collections.
 */
using System;
using System.Collections.Generic;

using BrareNex.Libraries;
using BrareNex.Common.Extensions;
using BrareNex.Common.Data;

namespace BrareNex.Common.ManagerForms
{
    [Serializable]
    public class FilterFieldDef : IIndexableObject<string>
    {


        public string KeyForItem { get { return FieldName; } }

        public string FieldName { get; set; } = "";
        public FilterTypeEnum FldType { get; set; } = FilterTypeEnum.Standard_Checkbox;

        public bool IsRequired { get; set; } = false;
        public List<string> CheckedByDefault { get; } = new List<string>();
        public KeyedCollection<string, FilterValueStyle> ValueStyles { get; } = new KeyedCollection<string, FilterValueStyle>();
        /// <summary>
        /// Defaults to "-1", the same string ItemRequest.AddLookupRequest uses for an unset lookup
        /// filter.
        /// </summary>
        public string LookupFilter { get; set; } = "-1";

        public FilterFieldDef(string FldName, FilterTypeEnum type, bool Req = false) { FieldName = FldName; FldType = type; IsRequired = Req; }

        public override string ToString() { return FieldName; }
    }
}
