/*
 * Bundles a list's key field, its column definitions and the DataRow objects to display.
 */
using BrareNex.Common.Data;
using System.Collections.Generic;
using System.Data;

namespace BrareNex.Common.ManagerForms
{
    public class ListModel
    {
        public Field PrimayKey { get; set; } = new Field();
        public FieldCollection<Field> Columns { get; set; } = new FieldCollection<Field>();
        public List<DataRow> Rows { get; set; } = new List<DataRow>();
    }
}
