/*
 * Contract for objects that expose a key of type TKey and a string form.
 */
using BrareNex.Libraries;

namespace BrareNex.Libraries
{
    public interface IIndexableObject<TKey>
    {
        TKey KeyForItem { get; }
        string ToString();
    }
}
