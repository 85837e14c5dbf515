/*
 * Reads a JSON file, deserialized with Newtonsoft.Json as one whole DataSet, and returns copies of
 * the tables named in the connection's DataSource. GetDataTable looks up a single table using the
 * DataSource text itself as the name.
 */
using System;
using System.Data;
using System.Data.SqlTypes;
using Newtonsoft.Json;
using System.Linq;
using System.IO;
using System.CodeDom;

namespace BrareNex.DataServices.DataSources
{
	public class Json : DataSourceBase
	{
		public override DataTable GetDataTable(BrareNex.Libraries.dbConnectionBase Source)
		{
			return GetDataSet(Source).Tables[Source.DataSource];
		}

		public override DataSet GetDataSet(BrareNex.Libraries.dbConnectionBase Source)
		{
			try
			{
				// When TestConnection reports failure without throwing, the result is null.
				if (!TestConnection(Source, true))
				{
					return null;
				}
				else
				{
					DataSet dataRead = JsonConvert.DeserializeObject<DataSet>(File.ReadAllText(Source.ConnectionString));

					DataSet dataOut = new DataSet(Path.GetFileNameWithoutExtension(Source.ConnectionString));

					string[] strList = Source.DataSource.ToLower().Split(';');

					for (int Tbl = 0; Tbl <= dataRead.Tables.Count - 1; Tbl++)
					{
						// A blank DataSource keeps every table; otherwise table names are compared
						// lowercased against the semicolon-split list. Copy is needed because a
						// DataTable can belong to only one DataSet.
						if ((strList.Length == 0 || strList.Contains(dataRead.Tables[Tbl].TableName.ToLower())) || strList.Length == 1 && strList[0] == "")
						{
							dataOut.Tables.Add(dataRead.Tables[Tbl].Copy());
						}
					}


					return dataOut;
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		public override string FileFilter { get; } = "Json Data Files|*.json|All Files|*.*";


		#region Constructors
		public Json(BrareNex.Libraries.dbConnectionBase cnSrc) : base(cnSrc) { }
		#endregion

	}
}
