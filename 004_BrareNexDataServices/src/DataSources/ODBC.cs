/*
 * Reads from and lists the objects of an ODBC data source through System.Data.Odbc. Each public
 * method makes a fresh connection through CreateConnection, opens it, does its work and closes it
 * in a finally block, so no connection outlives a call. GetDataSet runs the connection's SqlSelect
 * text with the shared Timeout and returns what DataExt.SQLReadDS builds. GetDataTable takes the
 * first table of that set.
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
using System.Data.Odbc;
using BrareNex.DataServices.ConnectionTypes;

namespace BrareNex.DataServices.DataSources
{
	public class ODBC : DataSourceBase
	{
		public override DataTable GetDataTable(BrareNex.Libraries.dbConnectionBase Source)
		{
			return GetDataSet(Source).Tables[0];
		}

		public override DataSet GetDataSet(BrareNex.Libraries.dbConnectionBase Source)
		{
			OdbcConnection cn = null;
			try
			{

				cn = (OdbcConnection)CreateConnection(Source);
				cn.Open();

				OdbcCommand cmd = new OdbcCommand(Source.AsODBC().SqlSelect, cn);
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
			OdbcConnection cn = new OdbcConnection(Source.ConnectionString);
			return cn;
		}

		public override List<string> ListDataSources(dbConnectionBase Source)
		{
			OdbcConnection cn = null;

			try
			{
				cn = (OdbcConnection)CreateConnection(Source);
				cn.Open();

				DataSet dtrTables = new DataSet();
				dtrTables.Tables.Add(cn.GetSchema("Tables"));
				dtrTables.Tables.Add(cn.GetSchema("Views"));
				dtrTables.Tables.Add(cn.GetSchema("Procedures"));

				List<string> DataSources = new List<string>();

				// SrcCols and TypCols line up by index with the Tables, Views and Procedures
				// schema tables added above, giving the name column and the prefix for each. Views
				// share TABLE_NAME with tables, and a procedure named GetOrders is listed as EXEC
				// GetOrders.
				string[] SrcCols = new string[] { "TABLE_NAME", "TABLE_NAME", "PROCEDURE_NAME" };
				string[] TypCols = new string[] { "", "", "EXEC " };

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
		/// Returns true once the connection opens. On failure it rethrows when ThrowException is
		/// true and otherwise returns false. The connection is closed in both outcomes.
		/// </summary>
		public override bool TestConnection(dbConnectionBase Source, bool ThrowException = true)
		{
			OdbcConnection cn = null;

			try
			{
				cn = (OdbcConnection)CreateConnection(Source);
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
		public ODBC(BrareNex.Libraries.dbConnectionBase cnSrc) : base(cnSrc) { }

		#endregion

	}
}
