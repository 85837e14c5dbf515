/*
 * Contract for objects that turn into a DataTable or append themselves as a new row to a given
 * table.
 */
using System.Data;
using BrareNex.Common.Caching;
using BrareNex.Common.Extensions;
using BrareNex.Common.Localization;
using BrareNex.Common.Data;
using BrareNex.Common.Helpers;
using BrareNex.Libraries;

namespace BrareNex.Common.Transport
{
    public interface IEntityToData
    {
        DataTable ToDataTable();
        void ToNewDatarow(DataTable Tbl);
    }
}
