/*
 * Byte-backed date editor choices, with Internal as the zero default.
 */
namespace BrareNex.Common.Editors
{
    public enum DateEditorOptionEnum : byte
    {
        Internal = 0,
        Control = 1,
        Advanced_Inline = 2,
        Advanced_Popup = 3
    }
}
