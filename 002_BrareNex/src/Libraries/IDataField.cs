/*
 * Contract for a named, typed field value with a string key for item lookup.
 */
using System.Data;

namespace BrareNex.Libraries
{
    public interface IDataField
    {
        string FieldName { get; set; }
        SqlDbType DataType { get; set; }
        string KeyForItem { get; }
        object Value { get; set; }
    }
}
