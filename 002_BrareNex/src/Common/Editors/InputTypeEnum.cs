/*
 * Byte-backed input kinds in value bands: _Empty at zero, Heading at 1, fields from 11 to 23,
 * files and pictures in the 80s, and Custom at 100.
 */
namespace BrareNex.Common.Editors
{
    public enum InputTypeEnum : byte
    {
        _Empty = 0,
        Heading = 1,
        Text = 11,
        Numeric = 12,
        DateTime = 13,
        DropdownList = 14,
        DropdownTree = 15,
        Checkbox = 17,
        DateRange = 21,
        DropdownPopup = 22,
        BrowseButton = 23,
        File = 80,
        Picture = 81,
        Custom = 100
    }
}
