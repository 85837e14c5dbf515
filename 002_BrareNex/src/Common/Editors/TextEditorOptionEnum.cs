/*
 * Byte-backed text editor choices, with Internal as the zero default.
 */
namespace BrareNex.Common.Editors
{
    public enum TextEditorOptionEnum : byte
    {
        Internal = 0,
        Single_Textbox = 1,
        Multiline_Textbox = 2,
        Password = 3
    }
}
