// Stand-in for Syncfusion XlsIO (not served by any registry): the enums its callers name.
using System;

namespace Syncfusion.XlsIO
{
    /// <summary>File format a workbook is opened or saved in; the stand-in reads and writes .xlsx only.</summary>
    public enum ExcelVersion { Excel97to2003 = 0, Excel2007 = 1, Excel2010 = 2, Excel2013 = 3, Excel2016 = 4 }

    public enum ExcelParseOptions { Default = 0, PreserveAll = 1 }

    public enum ExcelSaveType { SaveAsXLS = 0 }

    /// <summary>How a workbook stream is read; the stand-in reads .xlsx packages whatever is asked.</summary>
    public enum ExcelOpenType { Automatic = 0, SpreadsheetML2007 = 1 }

    public enum ExcelLegendPosition { Bottom = 0, Corner = 1, Top = 2, Right = 3, Left = 4 }

    [Flags]
    public enum ExcelExportDataTableOptions
    {
        None = 0,
        /// <summary>The first row of the range gives the column names.</summary>
        ColumnNames = 1,
        /// <summary>Formula cells give their computed value instead of the formula text.</summary>
        ComputedFormulaValues = 2,
        /// <summary>A column whose values are all numbers, dates or booleans gets that type; others are strings.</summary>
        DetectColumnTypes = 4,
        ExportHiddenColumns = 8,
        ExportHiddenRows = 16
    }

    /// <summary>Values line up with the callers' own HAlign enum.</summary>
    public enum ExcelHAlign { General = 0, Left = 1, Center = 2, Right = 3, Fill = 4, Justify = 5, CenterAcrossSelection = 6, Distributed = 7,
        HAlignGeneral = General, HAlignLeft = Left, HAlignCenter = Center, HAlignRight = Right }

    /// <summary>Values line up with the callers' own VAlign enum.</summary>
    public enum ExcelVAlign { Top = 0, Center = 1, Bottom = 2, Justify = 3, Distributed = 4 }

    /// <summary>Values line up with the callers' own LineStyle enum.</summary>
    public enum ExcelLineStyle { None = 0, Thin = 1, Medium = 2, Dashed = 3, Dotted = 4, Thick = 5, Double = 6, Hair = 7, Medium_dashed = 8, Dash_dot = 9, Medium_dash_dot = 10, Dash_dot_dot = 11, Medium_dash_dot_dot = 12, Slanted_dash_dot = 13 }

    public enum ExcelUnderline { None = 0, Single = 1, Double = 2 }

    public enum ExcelKnownColors { Black = 0, White = 1, Grey_40_percent = 2, Grey_80_percent = 3 }
}
