/*
 * Adds to IRecord one method returning field values keyed by string.
 */
using BrareNex.Libraries;

namespace BrareNex.DataServices
{
    public interface IRecordExt : IRecord
    {
        KeyedCollection<string, DataFieldBase> z_ExtractValues(bool ForSaving = true);
    }
}
