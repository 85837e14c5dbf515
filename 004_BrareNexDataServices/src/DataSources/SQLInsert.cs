/*
 * Rebuilds tables from a script of INSERT INTO statements. GetDataSet_AllTables reads the file,
 * joins statements that span several lines, and hands each one to AddRecord. AddRecord creates a
 * table the first time its name appears and adds one row per statement. GetFieldValues pairs the
 * listed field names with the values, and SqlFieldValue turns each value text into a typed value
 * and a column type. GetDataSet then keeps only the tables named in the connection's DataSource.
 */
using System;
using System.Collections.Generic;
using System.Data;
using BrareNex.Libraries;
using System.IO;
using System.Linq;
using System.Text;
using BrareNex.Common.Extensions;
using BrareNex.DataServices;

namespace BrareNex.DataServices.DataSources
{
	public class SQLInsert : DataSourceBase
	{
		public override DataTable GetDataTable(dbConnectionBase Source)
		{
			DataSet ds = GetDataSet(Source);

			// A blank DataSource returns the first table parsed; otherwise it returns the table of
			// that exact name.
			if (Source.DataSource == "") return ds.Tables[0];
			else return ds.Tables[Source.DataSource];
		}

		public override DataSet GetDataSet(dbConnectionBase Source)
		{
			DataSet dsRead = GetDataSet_AllTables(Source.ConnectionString);

			//DataSet DataSource - blank means all tables should be returned as the dataset dataSource
			string[] TableNames = Source.DataSource.Split(';');
			if (TableNames.Length == 0 || TableNames.Length == 1 && TableNames[0].Trim() == "")
			{
				return dsRead;
			}
			else
			{
				DataSet dsReturn = new DataSet(dsRead.DataSetName);
				for (int n = 0; n <= TableNames.Length - 1; n++)
				{
					// Names not found in the script are skipped. Copy is needed because a
					// DataTable can belong to only one DataSet.
					if (dsRead.Tables.Contains(TableNames[n]))
					{
						dsReturn.Tables.Add(dsRead.Tables[TableNames[n]].Copy());
					}
				}

				return dsReturn;
			}

		}


		public DataSet GetDataSet_AllTables(string Filename)
		{
			string[] Lines = System.IO.File.ReadAllLines(Filename);
			//Consolidate for multiple line sql records into one parsable line
			List<string> lstLines = new List<string>();
			int pos = 0;
			while (pos <= Lines.Length - 1)
			{
				// A line ending in ")" that holds VALUES is taken as a whole statement; any other
				// line is joined with the lines after it up to the next INSERT INTO.
				if (Lines[pos].Trim().EndsWith(")") && Lines[pos].ToLower().Contains("values"))
				{
					lstLines.Add(Lines[pos]);
					pos++;
				}
				else
				{
					// Take INSERT INTO T (a,b) followed by VALUES (1,2) on the next line. The
					// first line ends in ")" but has no VALUES, so both lines are joined into one
					// statement.
					StringBuilder strLine = new StringBuilder();
					strLine.AppendLine(Lines[pos]);

					pos++;
					while (pos <= Lines.Length - 1 && !Lines[pos].Trim().ToLower().StartsWith("insert into"))
					{
						if (Lines[pos].Trim().ToLower().StartsWith("insert into")) break;
						strLine.AppendLine(Lines[pos]);
						pos++;
					}
					lstLines.Add(strLine.ToString());
				}

			}

			DataSet ds = new DataSet(Path.GetFileNameWithoutExtension(Filename));
			for (int i = 0; i <= lstLines.Count - 1; i++)
			{
				// A statement that throws while being parsed adds no row, and parsing goes on with
				// the next one.
				try
				{
					AddRecord(ds, lstLines[i]);
				}
				catch (Exception)
				{
				}
				finally
				{
				}
			}
			return ds;
		}


		private void AddRecord(DataSet ds, string Statement)
		{
			// Statements shorter than 20 characters after trimming, or not starting with INSERT
			// INTO in any case, are ignored.
			if (Statement.Trim().Length < 20 || !Statement.Trim().ToUpper().StartsWith("INSERT INTO ")) return;

			Statement = Statement.ReplaceInv("INSERT INTO ", "").Trim();
			int pos = Statement.IndexOfAny(new char[] { ' ', '(' });
			if (pos < 0) { return; }

			// The table name runs up to the first space or opening parenthesis, so Orders(Id)
			// gives Orders.
			string tableName = Statement.Substring(0, pos).Trim();

			//Determine if we need to create the table so we know what datatypes to assign based on record-specific values
			DataTable tbl = null;
			List<SqlFieldValue> FVs = GetFieldValues(Statement);

			//If table already exists, use that
			if (ds.Tables.Contains(tableName)) { tbl = ds.Tables[tableName]; }
			//Build Table, Add Columns, And Add Table to DataSet
			else
			{
				tbl = new DataTable(tableName);
				// Column types come from the first statement seen for a table, and later
				// statements reuse those columns.
				for (int c = 0; c <= FVs.Count - 1; c++)
				{
					tbl.Columns.Add(FVs[c].FieldName, FVs[c].DataType.ToSystemType());
				}
				ds.Tables.Add(tbl);
			}

			//Populate Row
			DataRow dr = tbl.NewRow();
			for (int y = 0; y <= FVs.Count - 1; y++)
			{
				//Correct Datetime Values on Datetime Fields
				object Value = FVs[y].Value;
				// The datetime check reads the column at position y while the value is stored by
				// name, so later statements should list their fields in the table's column order.
				if (tbl.Columns[y].DataType.ToSqlDbType(SqlDbType.Variant).IsDateTime())
				{
					Value = new DateTime_Nullable(Value).ToSqlValue(false);
				}
				dr[FVs[y].FieldName] = Value;
			}
			tbl.Rows.Add(dr);
		}


		private List<SqlFieldValue> GetFieldValues(string Statement)
		{
			List<SqlFieldValue> FVs = new List<SqlFieldValue>();
			// Field names lie between the first ( and the first ). Values lie between the next (
			// after that ) and the last ) in the statement.
			string FieldNames = Statement.Substring(Statement.IndexOf("(") + 1, Statement.IndexOf(")") - Statement.IndexOf("(") - 1).Trim();
			string Values = Statement.Substring(Statement.IndexOf("(", Statement.IndexOf(")")) + 1, Statement.LastIndexOf(")") - Statement.IndexOf("(", Statement.IndexOf(")")) - 1).Trim();

			Queue<string> qFieldNames = new Queue<string>(FieldNames.Split(new char[] { ',' }));
			Queue<string> qValues = new Queue<string>(Values.Split(new char[] { ',' }));

			int cnt = qFieldNames.Count;

			for (int y = 0; y <= cnt - 1; y++)
			{
				string FldName = qFieldNames.Dequeue().Trim();
				string FldValue = qValues.Dequeue().Trim();

				// Commas inside quoted text split one value into several pieces. While more values
				// than names remain, a piece that opens a quote without closing it is joined with
				// the pieces that follow. For fields a,b with ('x,y',2), the pieces 'x, y' and 2
				// rejoin as 'x,y' and 2.
				if (qFieldNames.Count != qValues.Count)
				{
					if (FldValue.StartsWith("'") && !FldValue.EndsWith("'"))
						while (!FldValue.Trim().EndsWith("'"))
						{
							FldValue = FldValue + "," + qValues.Dequeue();
						}
				}

				FVs.Add(new SqlFieldValue(FldName, FldValue));
			}
			return FVs;
		}

		/// <summary>
		/// NULL in any case becomes DBNull. Quoted text loses its outer quotes and has doubled
		/// quotes unescaped, so 'O''Brien' gives O'Brien. Text with a dot becomes a double with
		/// Decimal type, and anything else goes through ToInt with Int type. Names starting with
		/// dtm or containing date start as DateTime, but a numeric value replaces that type.
		/// </summary>
		internal class SqlFieldValue
		{
			public string FieldName { get; set; } = "";
			public object Value { get; set; } = DBNull.Value;
			public SqlDbType DataType { get; set; } = SqlDbType.VarChar;

			public SqlFieldValue(string FldName, string mValue)
			{
				this.FieldName = FldName.Trim();
				if (this.FieldName.ToLower().StartsWith("dtm") || this.FieldName.ToLower().Contains("date")) DataType = SqlDbType.DateTime;


				if (mValue.ToLower().Trim() == "null")
				{
					Value = DBNull.Value;
				}
				else if (mValue.Trim().StartsWith("'") && mValue.Length >= 2)
				{
					Value = mValue.Trim().Substring(1, mValue.Trim().Length - 2).Replace("''", "'");
				}
				else if(mValue.Contains("."))
				{
					Value = mValue.ToDouble();
					DataType = SqlDbType.Decimal;
				}
				else
				{
					Value = mValue.ToInt();
					DataType = SqlDbType.Int;
				}
			}
		}
		public override string FileFilter { get; } = "SQL Scripts|*.sql|Text Files|*.txt|All Files|*.*";

		#region Constructors
		public SQLInsert(dbConnectionBase cnSrc) : base(cnSrc) { }

		#endregion

	}
}
