/*
 * DataTable and DataSet helpers: copying a table under a new name, turning rows into ComboItem
 * lists, and moving a DataSet to and from an Excel workbook through Syncfusion XlsIO. Saving
 * creates one worksheet per table and fills each sheet by name. Loading replaces the DataSet's
 * tables with one table per chosen worksheet.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using Syncfusion.XlsIO;

// ReSharper disable once CheckNamespace

namespace BrareNex.DataServices.Extensions
{
    public static class DataTablesExt
    {
        public static DataTable Copy(this DataTable Src, string NewName)
        {
            var Tbl = Src.Copy();
            // An empty NewName keeps the source table's name.
            if (!NewName.IsEmpty()) Tbl.TableName = NewName;
            return Tbl;
        }
        
        public static List<ComboItem> ToComboItems(this DataTable Tbl, string fldIdOrCode, string fldText, string fldExtra = "")
        {
            List<ComboItem> Coll = new List<ComboItem>();

            for (var i = 0; i < Tbl.Rows.Count; i++)
            {
                // One item per row, in row order.
                Coll.Add(new ComboItem(Tbl.Rows[i], fldIdOrCode, fldText, fldExtra));
            }

            return Coll;
        }
        
        public static void SaveToExcel(this DataSet ds, string Filename, short VersionNo = 2013)
        {
            ExcelEngine excelEngine = null;
            try
            {
                var TableNames = new List<string>();
                for (var i = 0; i < ds.Tables.Count; i++) TableNames.Add(ds.Tables[i].TableName);
                
                excelEngine = new ExcelEngine { ThrowNotSavedOnDestroy = false };
                // Sheets are created from the table names and looked up by those names below, so
                // table names must be distinct and valid sheet names.
                var wb = excelEngine.Excel.Workbooks.Create(TableNames.ToArray());
                // VersionNo 2013 forms "Excel2013"; Excel2013 is the default value passed to
                // ToEnum.
                wb.Version = string.Format("Excel{0}", VersionNo).ToEnum(ExcelVersion.Excel2013);
                
                for (var i = 0; i < ds.Tables.Count; i++)
                {
                    var Dt = ds.Tables[i];
                    var ws = wb.Worksheets[Dt.TableName];
                    // Column headers go in row 1 and data starts at row 2, column 1.
                    ws.ImportDataTable(Dt, true, 1, 1);
                }

                wb.SaveAs(Filename);
                // Closed with false, so nothing is saved a second time after SaveAs.
                wb.Close(false);
                wb = null;
            }
            catch(Exception ex) { throw ex; }
            finally {
                excelEngine.Dispose();
                excelEngine = null;
            }
        }

        public static void LoadFromExcel(this DataSet ds, string Filename, string[] Sheets = null, short VersionNo = 2013)
        {
            ExcelEngine excelEngine = null;
            try
            {
                excelEngine = new ExcelEngine { ThrowNotSavedOnDestroy = false };
                
                var excelDoc = excelEngine.Excel.Workbooks.Open(Filename, string.Format("Excel{0}", VersionNo).ToEnum(ExcelVersion.Excel2013));

                var SheetsList = new List<string>();
                // With no sheet list, every worksheet is read in workbook order.
                if (Sheets == null || Sheets.Length == 0) {
                    for (var i = 0; i < excelDoc.Worksheets.Count; i++)
                    {
                        SheetsList.Add(excelDoc.Worksheets[i].Name);
                    }
                }
                else {
                    SheetsList.AddRange(Sheets);
                }
                
                ds.DataSetName = System.IO.Path.GetFileName(Filename);
                // Existing tables are removed, so the DataSet holds only the sheets read here.
                ds.Tables.Clear();

                for(var i = 0; i < SheetsList.Count; i++)
                {
                    var excelSheet = excelDoc.Worksheets[SheetsList[i]];
                    // The first used row becomes the column names, formulas give their computed
                    // values, and hidden rows and columns are included.
                    var TmpTbl = excelSheet.ExportDataTable(excelSheet.UsedRange,
                        ExcelExportDataTableOptions.ColumnNames | ExcelExportDataTableOptions.ComputedFormulaValues |
                        ExcelExportDataTableOptions.ExportHiddenColumns | ExcelExportDataTableOptions.ExportHiddenRows);
                    TmpTbl.TableName = excelSheet.Name;
                    ds.Tables.Add(TmpTbl);
                }

                excelDoc.Close(false);
                excelDoc = null;
            }
            catch(Exception ex) { throw ex; }
            finally {
                excelEngine.Dispose();
                excelEngine = null;
            }
        }
    }
}
