/*
 * Contract for items that give a string form and report whether they are empty.
 */
using BrareNex.Common;

namespace BrareNex.Common
{
    public interface IItem
    {
        string ToString();

        bool IsEmpty();
    }
}
