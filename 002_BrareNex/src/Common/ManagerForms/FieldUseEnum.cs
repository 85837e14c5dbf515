/*
 * Byte-backed field uses, with Generic as the zero default.
 */
namespace BrareNex.Common.ManagerForms
{
    public enum FieldUseEnum : byte
    {
        Generic = 0,
        Filters = 1,
        Columns = 2
    }
}
