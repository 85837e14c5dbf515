/*
 * Reads delimited text into a DataTable of string columns, either from the file named by a
 * connection or from an array of lines already in memory. Both paths take the first non-blank line
 * as the header and pass it to BuildTableColumns to create uniquely named columns. Every later
 * line then goes through ProcessLine, which splits it on the delimiter, strips the row start and
 * end quotes, and pads or cuts it to the header's field count. Lines that ProcessLine reduces to
 * no fields add no row. The delimiter array holds the row start quote, field delimiter and row end
 * quote at indexes 0, 1 and 2.
 */
using System;
using System.CodeDom;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlTypes;
using System.IO;
using System.Linq;
using static BrareNex.Common.Extensions.StringExt;
using static BrareNex.Libraries.CommonMod_Text;

namespace BrareNex.DataServices.DataSources
{
	public class Csv : DataSourceBase
	{
		/// <summary>
		/// The table is named after the connection string's file name without extension, so
		/// C:\data\orders.csv gives orders. ReadCSV runs with ReturnBlanksAsNulls left false.
		/// </summary>
		public override DataTable GetDataTable(BrareNex.Libraries.dbConnectionBase Source)
		{
			DataTable dataReturn = new DataTable(Path.GetFileNameWithoutExtension(Source.ConnectionString));
			ReadCSV(Source.AsCsv(), dataReturn);
			return dataReturn;
		}

		public override DataSet GetDataSet(BrareNex.Libraries.dbConnectionBase Source)
		{
			DataSet dataReturn = new DataSet(Path.GetFileNameWithoutExtension(Source.ConnectionString));
			dataReturn.Tables.Add(GetDataTable(Source));
			return dataReturn;
		}

		/// <summary>
		/// The TableName doubles as the filename of the connection built here, and that connection
		/// only supplies the delimiters to ProcessLine. If every line is blank after trimming, the
		/// table comes back with no columns and no rows.
		/// </summary>
		public DataTable GetDataTable(string[] Lines, string[] Delimiters, string TableName = "CsvData", bool ReturnBlanksAsNulls = false)
		{
			DataTable dataReturn = new DataTable(TableName);
			int intRow = 0;
			string strLine = "";
			ConnectionTypes.Csv cn = new ConnectionTypes.Csv(TableName, Delimiters);
			while (intRow < Lines.Length && Lines[intRow].Trim() == "")
				intRow += 1;

			if (intRow < Lines.Length)
			{
				strLine = Lines[intRow];
				intRow += 1;
			}
			else
				return dataReturn;

			List<string> FieldNames = BuildTableColumns(dataReturn, cn, strLine);

			while (intRow < Lines.Length)
			{
				strLine = Lines[intRow++];
				// Passing the header's field count makes ProcessLine pad short rows with empty
				// strings and cut long ones to that count.
				List<object> Values = Helper.ToObjectList(ProcessLine(strLine, cn, FieldNames.Count), ReturnBlanksAsNulls);

				// ProcessLine returns an empty list for blank lines, so those lines add
				// no row.
				if (Values.Count > 0)
					dataReturn.Rows.Add(Values.ToArray());
			}

			return dataReturn;
		}

		/// <summary>
		/// An empty file throws before any column is made. The catch only rethrows, and the finally
		/// block closes the reader whether parsing succeeds or throws.
		/// </summary>
		private void ReadCSV(ConnectionTypes.Csv cn, DataTable Tbl, bool ReturnBlanksAsNulls = false)
		{
			StreamReader sr = null;

			try
			{
				sr = new StreamReader(cn.Filename);
				if (sr.Peek() == -1)
					throw new Exception("Text file is empty and does not contain any data");

				string strLine = "";
				// Lines equal to the empty string are skipped until the header line is found.
				while (strLine == "")
				{
					strLine = sr.ReadLine();
				}

				List<string> FieldNames = BuildTableColumns(Tbl, cn, strLine);

				while (sr.Peek() != -1)
				{
					strLine = sr.ReadLine();
					List<object> vals = Helper.ToObjectList(ProcessLine(strLine, cn,FieldNames.Count),ReturnBlanksAsNulls);

					if (vals.Count > 0)
						Tbl.Rows.Add(vals.ToArray());
				}
			}
			catch (Exception)
			{
				throw;
			}
			finally
			{
				if (sr != null)
				{
					sr.Close();
					sr.Dispose();
				}
				sr = null;
			}
		}

		/// <summary>
		/// Column names come from the header line, split like a data row but without column
		/// forcing. A blank name becomes Column_ plus its position, and a name that still appears
		/// more than once gets _ plus its position. For Id,Name,Id the first Id becomes Id_0 while
		/// the last stays Id, because the count is taken after earlier renames. Every column is
		/// typed as string.
		/// </summary>
		private List<string> BuildTableColumns(DataTable Tbl, ConnectionTypes.Csv cn, string strLine)
		{
			List<string> FieldNames = ProcessLine(strLine, cn);

			//Build Table Columns - Ensure Unique Names
			for (int v = 0; v <= FieldNames.Count - 1; v++)
			{
				if (FieldNames[v] == "") FieldNames[v] = "Column_" + v.ToString().Trim();
				if (FieldNames.Count(f => f == FieldNames[v]) > 1)
					FieldNames[v] += string.Format("_{0}", v);

				Tbl.Columns.Add(FieldNames[v], Type.GetType("System.String"));
			}

			return FieldNames;
		}

		/// <summary>
		/// ColumnCount -1, the header case, leaves the number of fields as found. Fields are
		/// returned trimmed.
		/// </summary>
		private List<string> ProcessLine(string strLine, ConnectionTypes.Csv cn, int ColumnCount = -1, bool SkipBlankLines = true)
		{
			// Lines with no characters after trimming are treated as empty and yield no
			// fields.
			if (strLine.Trim().Length == 0)
				return new List<string>();

			string[] Ch = cn.Delimiters;

			if (!IsEmpty(Ch[0]) && !IsEmpty(Ch[1]))
				strLine = strLine.Trim();

			// Character 0 is removed before the line is split on the whole delimiter string. A
			// line with no delimiter comes back below as one field, untrimmed and not padded.
			List<string> lstItems = new List<string>(strLine.Replace(Convert.ToChar(0).ToString(), "").Split(new string[] { Ch[1] }, StringSplitOptions.None));
			if (lstItems.Count <= 1) return lstItems;							//Sanity Check:  No entries except a null.  Exit

			// A line made only of delimiters counts as blank. For ",,," with "," the split gives 4
			// items, and the length 3 is not more than 3 × 1, so no fields are returned.
			if (SkipBlankLines && strLine.Length <= (lstItems.Count - 1) * Ch[1].Length)
			{
				lstItems.Clear();
				return lstItems;
			}

			//Strip Off String Delimiters
			if (Ch[0].Length > 0 && lstItems[0].Length > Ch[0].Length) lstItems[0] = lstItems[0].Substring(Ch[0].Length);
			// The quotes wrap the whole row, not each field. For "a","b","c" split on "," with "
			// as both quotes, the pieces are "a, b and c", and stripping leaves a, b, c. Each
			// strip happens only when the field is longer than the quote.
			if (Ch[2].Length > 0 && lstItems.Last().Length > Ch[2].Length)
			{
				var ln = lstItems[lstItems.Count - 1];
				lstItems[lstItems.Count - 1] = ln.Substring(0, ln.Length - Ch[2].Length);
			}

			//Force Column Counts
			if (ColumnCount > 0 && lstItems.Count != ColumnCount)
			{
				if (lstItems.Count > ColumnCount) 
					lstItems.RemoveRange(ColumnCount, lstItems.Count - ColumnCount);
				else if (lstItems.Count < ColumnCount)
				{
					int addColumns = ColumnCount - lstItems.Count;
					for(int n=0; n <= addColumns - 1; n++)
					{
						lstItems.Add("");
					}
				}
			}
				return lstItems.Select(item => item.Trim()).ToList();			//Remove Any Leading/Trailing Spaces
		}


		public override string FileFilter { get; } = "Text Files|*.txt;*.csv;*.prn|All Files|*.*";

		#region Constructors

		public Csv(BrareNex.Libraries.dbConnectionBase cnSrc) : base(cnSrc) { }

		public Csv(ConnectionTypes.Csv cnSrc) : base(cnSrc)	{ }

		public Csv(string Filename, string[] Delimiters) : this(new ConnectionTypes.Csv(Filename, Delimiters)) { }

		/// <summary>
		/// Builds the three-slot delimiter array in the order ProcessLine reads it: start quote,
		/// delimiter, end quote.
		/// </summary>
		public Csv(string Filename, string Delimiter, string RowStartQuote = "", string RowEndQuote = "") : this(Filename, new string[] { RowStartQuote, Delimiter, RowEndQuote }) { }
		#endregion

	}
}
