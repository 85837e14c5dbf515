/*
 * Contract for objects that can produce a ComboItem of themselves.
 */
using BrareNex.Libraries;

namespace BrareNex.Libraries
{
    public interface ICanCreateComboItem
    {
        ComboItem ToComboItem();
    }
}
