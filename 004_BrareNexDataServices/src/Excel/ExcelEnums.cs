/*
 * Enumerations for worksheet cell formatting: horizontal and vertical alignment, which border
 * sides to draw, border line styles, and whether column headers show captions or field names.
 */
using System;

namespace BrareNex.DataServices.Excel
{
    public enum HAlign
    {
        General = 0,
        Left = 1,
        Center = 2,
        Right = 3,
        Fill = 4,
        Justify = 5,
        CenterAcrossSelection = 6,
        Distributed = 7
    }

    public enum VAlign : short
    {
        General = -1,
        Top = 0,
        Middle = 1,
        Bottom = 2,
        Justify = 3,
        Distributed = 4
    }

    /// <summary>
    /// As flags, Outside and Inside combine to 3, while All is its own bit (128), not their sum.
    /// </summary>
    [Flags]
    public enum BorderSide : short
    {
        None = 0,
        Outside = 1,
        Inside = 2,
        All = 128
    }

    public enum LineStyle
    {
        None = 0,
        Thin = 1,
        Medium = 2,
        Dashed = 3,
        Dotted = 4,
        Thick = 5,
        Double = 6,
        Hair = 7,
        Medium_dashed = 8,
        Dash_dot = 9,
        Medium_dash_dot = 10,
        Dash_dot_dot = 11,
        Medium_dash_dot_dot = 12,
        Slanted_dash_dot = 13
    }

    public enum ColumnHeadersEnum : byte
    {
        Captions = 0,
        FieldNames = 1
    }
}
