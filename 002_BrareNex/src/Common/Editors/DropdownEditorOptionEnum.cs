/*
 * Byte-backed dropdown editor choices, with Internal as the zero default.
 */
namespace BrareNex.Common.Editors
{
    public enum DropdownEditorOptionEnum : byte
    {
        Internal = 0,
        Standard = 1,
        Advanced = 2
    }
}
