/*
 * Reads from and lists the objects of an OLE DB data source through System.Data.OleDb, in the same
 * shape as the ODBC source. Each call creates and opens its own connection via CreateConnection
 * and closes it in finally. GetDataTable returns the first table of GetDataSet, which applies the
 * shared Timeout to the command. ListDataSources builds its list from OLE DB schema rowsets
 * instead of named schema collections, then flattens them into plain names.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Sql;
using System.Data.SqlClient;
using System.Data.Common;
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using static BrareNex.Common.Extensions.StringExt;
using static BrareNex.Libraries.CommonMod_Text;
using System.Data.OleDb;

namespace BrareNex.DataServices.DataSources
{
	/// <summary>
	/// Runs the DataSource text (a bare table name as SELECT * FROM it) as a command against an OLE DB
	/// connection and returns every result set.
	/// </summary>
	public class OleDB : DataSourceBase
	{
		public override DataTable GetDataTable(BrareNex.Libraries.dbConnectionBase Source)
		{
			return GetDataSet(Source).Tables[0];
		}

		public override DataSet GetDataSet(BrareNex.Libraries.dbConnectionBase Source)
		{
			OleDbConnection cn = null;
			try
			{

				cn = (OleDbConnection)CreateConnection(Source);
				cn.Open();

				OleDbCommand cmd = new OleDbCommand(Source.AsOleDB().SqlSelect, cn);
				cmd.CommandTimeout = Timeout;
				return DataExt.SQLReadDS(cmd);
			}
			catch (Exception ex)
			{
				throw ex;
			}
			finally
			{
				if (cn != null)
				{
					if (cn.State == ConnectionState.Open)
						cn.Close();
				}
				cn = null;
			}
		}

		public override DbConnection CreateConnection(dbConnectionBase Source)
		{
			OleDbConnection cn = new OleDbConnection(Source.ConnectionString);
			return cn;
		}

		public override List<string> ListDataSources(dbConnectionBase Source)
		{
			OleDbConnection cn = null;

			try
			{
				cn = (OleDbConnection)CreateConnection(Source);
				cn.Open();

				DataSet dtrTables = new DataSet();
				// In the Tables schema restriction array the slots are catalog, schema, table name
				// and table type. The fourth value limits the rows to base tables here and to
				// views in the next call.
				DataTable tblTables = cn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, new object[] { null, null, null, "TABLE" });
				tblTables.TableName = "Tables";
				dtrTables.Tables.Add(tblTables);

				tblTables = cn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, new object[] { null, null, null, "VIEW" });
				tblTables.TableName = "Views";
				dtrTables.Tables.Add(tblTables);

				// Procedures are fetched with every restriction left null, so all procedures the
				// provider reports are listed.
				tblTables = cn.GetOleDbSchemaTable(OleDbSchemaGuid.Procedures, new object[] { null, null, null, null });			//Could not define any constraints or restrictions
				tblTables.TableName = "Procedures";
				dtrTables.Tables.Add(tblTables);

				List<string> DataSources = new List<string>();

				// These arrays are index-aligned with the Tables, Views and Procedures tables
				// added above. Only procedure names get the EXEC prefix, so GetOrders is listed as
				// EXEC GetOrders.
				string[] SrcCols = new string[] { "TABLE_NAME", "TABLE_NAME", "PROCEDURE_NAME"};
				string[] TypCols = new string[] { "",				"",				"EXEC "};

				for (int FrWorks = 0; FrWorks <= dtrTables.Tables.Count - 1; FrWorks++)
				{
					string SrcCol = SrcCols[FrWorks];
					string Prefix = TypCols[FrWorks];

					for (int ary = 0; ary <= dtrTables.Tables[FrWorks].Rows.Count - 1; ary++)
					{
						DataSources.Add(Prefix + dtrTables.Tables[FrWorks].Rows[ary][SrcCol].ToString());
					}

				}

				return DataSources;
			}
			catch(Exception ex)
			{
				throw ex;
			}
			finally
			{
				if (cn != null)
				{
					if (cn.State == ConnectionState.Open)
						cn.Close();
				}
				cn = null;
			}
		}
		/// <summary>
		/// Reports whether the connection opens, rethrowing the error only when ThrowException is
		/// true. The connection is closed in both outcomes.
		/// </summary>
		public override bool TestConnection(dbConnectionBase Source, bool ThrowException = true)
		{
			OleDbConnection cn = null;

			try
			{
				cn = (OleDbConnection)CreateConnection(Source);
				cn.Open();

				return true;
			}
			catch (Exception ex)
			{
				if (ThrowException)
					throw ex;

				return false;
			}
			finally
			{
				if (cn != null)
				{
					if (cn.State == ConnectionState.Open)
						cn.Close();
				}
				cn = null;
			}
		}

		#region Constructors
		public OleDB(BrareNex.Libraries.dbConnectionBase cnSrc) : base(cnSrc) { }

		#endregion

	}
}
