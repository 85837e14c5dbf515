/*
 * Reads from and lists the objects of a SQL Server database through SqlClient. Unlike the ODBC and
 * OLE DB sources, GetDataSet sends the DataSource text itself as the command, and
 * DataExt.SQLReadDS returns its results. GetDataTable keeps the first table of those results. Each
 * method opens its own connection from CreateConnection and closes it in finally.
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

namespace BrareNex.DataServices.DataSources
{
	public class SQLServer : DataSourceBase
	{
		public override DataTable GetDataTable(BrareNex.Libraries.dbConnectionBase Source)
		{
			return GetDataSet(Source).Tables[0];
		}

		public override DataSet GetDataSet(BrareNex.Libraries.dbConnectionBase Source)
		{
			SqlConnection cn = null;
			try
			{

				cn = (SqlConnection)CreateConnection(Source);
				cn.Open();

				SqlCommand cmd = new SqlCommand(Source.DataSource,cn);
				cmd.CommandTimeout = Timeout;
				return DataExt.SQLReadDS(cmd);
			}
			catch (Exception ex)
			{
				throw ex;
			}
			finally
			{
				if(cn != null)
				{
					if (cn.State == ConnectionState.Open)
						cn.Close();
				}
				cn = null;
			}
		}

		public override DbConnection CreateConnection(dbConnectionBase Source)
		{
			return new SqlConnection(Source.ConnectionString);
		}

		public override List<string> ListDataSources(dbConnectionBase Source)
		{
			SqlConnection cn = null;

			try
			{
				cn = (SqlConnection)CreateConnection(Source);
				cn.Open();

				// One batch of three queries against sysobjects lists user tables (U), views (V)
				// and procedures (P, further limited to category 0), each ordered by name.
				// FormatStr fills in the type and the extra condition.
				string strQuery = "SELECT name FROM sysobjects WHERE (type = '{0}') {1} ORDER BY name ASC";
				SqlCommand cmd = new SqlCommand("",cn);
				cmd.CommandText = FormatStr(strQuery, new object[] { "U", "" }) + ";" + FormatStr(strQuery, new object[] { "V", "" }) + ";" + FormatStr(strQuery, new object[] { "P", "AND (category = 0)" });
				// The three result sets are named Tables, Views and Procedures in that order,
				// matching ExecPrefix by index. Procedures are therefore listed as EXEC plus the
				// name.
				DataSet dtrTables = DataExt.SQLReadDS(cmd,new string[] {"Tables","Views","Procedures"});

				List<string> DataSources = new List<string>();

				string[] ExecPrefix = new string[] {"",	"", "EXEC "};

				for (int FrWorks = 0; FrWorks <= dtrTables.Tables.Count - 1; FrWorks++)
				{
					string SrcCol = "name";
					string Prefix = ExecPrefix[FrWorks];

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
		/// Opens a connection to check it. Failures rethrow when ThrowException is true and
		/// otherwise yield false.
		/// </summary>
		public override bool TestConnection(dbConnectionBase Source, bool ThrowException = true)
		{
			SqlConnection cn = null;

			try
			{
				cn = (SqlConnection)CreateConnection(Source);
				cn.Open();

				return true;
			}
			catch(Exception ex)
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
		public SQLServer(BrareNex.Libraries.dbConnectionBase cnSrc) : base(cnSrc) { }

		#endregion

	}
}
