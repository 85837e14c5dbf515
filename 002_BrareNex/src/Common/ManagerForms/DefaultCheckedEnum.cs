/*
 * Byte-backed default check states: None, Some, and All at 10.
 */
namespace BrareNex.Common.ManagerForms
{
    public enum DefaultCheckedEnum : byte
    {
        None = 0,
        Some = 1,
        All = 10
    }
}
