/*
 * Read-only indexed access plus a count for a collection of T.
 */
using BrareNex.Common;

namespace BrareNex.Common.Helpers
{
    public interface ICollectionBase<T>
    {
        T this[int Index] { get; }
        int Count { get; }
    }
}
