/*
 * Loads worksheets from an Excel workbook into a DataSet, one DataTable per sheet, through the
 * Syncfusion XlsIO engine. GetDataSet opens the workbook and keeps the sheets named in the
 * connection's Worksheet list, or all of them when that list is blank. It exports each kept
 * sheet's used range with ReadWorksheet, and GetDataTable returns the first of those tables.
 * ListDataSources opens the workbook only to collect sheet names. Each call creates its own engine
 * and closes the workbook without saving in a finally block.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using Syncfusion.XlsIO;
using LibRes = BrareNex.Libraries;


namespace BrareNex.DataServices.DataSources
{
	public class Excel : DataSourceBase
	{
		public override DataTable GetDataTable(BrareNex.Libraries.dbConnectionBase Source)
		{
			return GetDataSet(Source).Tables[0];
		}

		public override DataSet GetDataSet(BrareNex.Libraries.dbConnectionBase Source)
		{
			ExcelEngine excelEngine = null;
			ConnectionTypes.Excel xlsCN = Source.AsExcel();

			IWorkbook workbook = null;

			try
			{
				excelEngine = new ExcelEngine();
				// Keeps the engine from throwing over the unsaved workbook when it is disposed in
				// the finally block.
				excelEngine.ThrowNotSavedOnDestroy = false;

				// Files ending in .xls, in any case, open in the 97-2003 format; every other name
				// opens as 2013.
				ExcelVersion excelVersion = ExcelVersion.Excel2013;
				if (xlsCN.Filename.ToLower().Trim().EndsWith(".xls"))
				{
					excelVersion = ExcelVersion.Excel97to2003;
				}

				DataSet dataReturn = new DataSet(Path.GetFileNameWithoutExtension(xlsCN.Filename));


				workbook = excelEngine.Excel.Workbooks.Open(xlsCN.Filename, excelVersion);
				// Sheet names are matched lowercased and split on semicolons, so "Sales;Costs"
				// keeps the sheets sales and costs. Entries are not trimmed one by one, so a space
				// after a semicolon becomes part of the name.
				string[] Sheets = xlsCN.Worksheet.ToLower().Trim().Split(';');

				for (int s = 0; s <= workbook.Worksheets.Count - 1; s++)
				{
					if ((Sheets.Length > 0 && Sheets[0].Trim() != "") && !Sheets.Contains(workbook.Worksheets[s].Name.ToLower()))
					{
						continue;
					}

					DataTable dtrResults = ReadWorksheet(xlsCN, workbook.Worksheets[s]);
					if (dtrResults == null) continue;

					dataReturn.Tables.Add(dtrResults);
				}

				return dataReturn;
			}
			catch (Exception Ex)
			{
				throw Ex;
			}
			finally
			{
				if (workbook != null)
				{
					workbook.Close(false);
					workbook = null;
				}

				excelEngine.Dispose();
				excelEngine = null;
			}
		}

		private DataTable ReadWorksheet(ConnectionTypes.Excel cn, IWorksheet Sht)
		{
			// The first row of the used range supplies column names, formulas export as their
			// computed values, and column types are detected from the data. The table takes the
			// sheet's name.
			DataTable dataReturn = Sht.ExportDataTable(Sht.UsedRange, Syncfusion.XlsIO.ExcelExportDataTableOptions.ColumnNames | Syncfusion.XlsIO.ExcelExportDataTableOptions.ComputedFormulaValues | Syncfusion.XlsIO.ExcelExportDataTableOptions.DetectColumnTypes);
			dataReturn.TableName = Sht.Name;

			return dataReturn;
		}

		public override List<string> ListDataSources(BrareNex.Libraries.dbConnectionBase Source)
		{
			ExcelEngine excelEngine = null;
			IWorkbook mWorkbook = null;
			ConnectionTypes.Excel xlsCN = Source.AsExcel();

			try
			{
				excelEngine = new ExcelEngine();
				excelEngine.ThrowNotSavedOnDestroy = false;

				mWorkbook = excelEngine.Excel.Workbooks.Open(xlsCN.Filename, ExcelParseOptions.PreserveAll);
				List<string> lst = new List<string>();
				for (int s = 0; s <= mWorkbook.Worksheets.Count - 1; s++)
					lst.Add(mWorkbook.Worksheets[s].Name);

				mWorkbook.Close(false);
				mWorkbook = null;
				return lst;
			}
			catch (Exception Ex)
			{
				throw Ex;
			}
			finally
			{
				if (mWorkbook != null)
				{
					mWorkbook.Close(false);
					mWorkbook = null;
				}

				excelEngine.Dispose();
				excelEngine = null;

			}
		}

		public override string FileFilter { get; } = "MS Excel Workbooks|*.xls;*.xlsx";


		#region Constructors

		public Excel(BrareNex.Libraries.dbConnectionBase cnSrc) : base(cnSrc)
		{ }
		#endregion

	}
}
