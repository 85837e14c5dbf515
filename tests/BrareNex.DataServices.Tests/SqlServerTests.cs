/*
 * Runs the SQL Server connection type, ServerHandler lookups and record saving against a local
 * server process started for each test. The constructor launches the process, reads the port it
 * reports, and creates tblCity and metaTableUpdates. Dispose stops the process and removes the
 * temporary folder. Each test opens its own SqlConnection with pooling off.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using BrareNex.Common.Transport;
using BrareNex.DataServices.Caching;
using BrareNex.DataServices.Database;
using BrareNex.DataServices.Extensions;
using BrareNex.Libraries;
using BrareNex.Libraries.ServerObjects;
using Xunit;
using CT = BrareNex.DataServices.ConnectionTypes;

namespace BrareNex.DataServices.Tests
{
    /// <summary>The SQL Server source against the stand-in server (stubs/SqlServer) on a free port of 127.0.0.1.</summary>
    public class SqlServerTests : IDisposable
    {
        private readonly TempFolder Tmp = new TempFolder();
        /// <summary>
        /// Dispose closes this process's redirected input to ask it to end.
        /// </summary>
        private readonly Process Server;
        private readonly string Cs;

        public SqlServerTests()
        {
            // The executable is reached by going five folders up from the test output folder.
            string Exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "SqlServer", "bin", "Release", "net48", "SqlServerStandIn.exe");
            // The process runs under mono with the temporary folder as an argument. Output is
            // redirected so the port can be read.
            Server = Process.Start(new ProcessStartInfo("mono", $"\"{Exe}\" 0 \"{Tmp.Folder}\"")
            { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardInput = true });
            // The first line announces the port: cutting the 13-character "listening on " prefix
            // from "listening on 50123" leaves 50123.
            string Line = Server.StandardOutput.ReadLine() ?? "";
            Assert.StartsWith("listening on ", Line);
            // With pooling off, closing a SqlConnection ends its physical connection rather than
            // keeping it for reuse.
            Cs = $"Data Source=127.0.0.1,{Line.Substring(13)};Initial Catalog=master;User ID=sa;Password=x;Pooling=false";
            using (var cn = new SqlConnection(Cs))
            {
                cn.Open();
                // metaTableUpdates starts empty, and the lookup test checks the rows ServerHandler
                // adds to it.
                new SqlCommand("CREATE TABLE tblCity (CityID int, Name varchar(50)); INSERT INTO tblCity VALUES (1, 'Oslo'); INSERT INTO tblCity VALUES (2, 'Rome');" +
                    "CREATE TABLE metaTableUpdates (TableNo int, dtmUpdated datetime)", cn).ExecuteNonQuery();
            }
        }

        public void Dispose()
        {
            // If the process has not exited 5000 ms after its input is closed, it is killed.
            if (!Server.HasExited) { Server.StandardInput.Close(); Server.WaitForExit(5000); }
            if (!Server.HasExited) Server.Kill();
            Tmp.Dispose();
        }

        [Fact]
        public void SqlServer_ReadsEveryResultSetIntoDataSet()
        {
            // Two statements in one command give two result sets, read into two tables in order.
            var ds = new CT.SqlServer(Cs, "SELECT CityID, Name FROM tblCity ORDER BY CityID; SELECT COUNT(*) AS N FROM tblCity").GetDataSet();

            Assert.Equal(2, ds.Tables.Count);
            Assert.Equal("Rome", ds.Tables[0].Rows[1]["Name"]);
            Assert.Equal(2, Convert.ToInt32(ds.Tables[1].Rows[0]["N"]));
        }

        [Fact]
        public void ServerHandler_SendsUncachedLookupsInOneBatchAndStampsNewTables()
        {
            var City = new DatabaseTable() { TableName = "tblCity" };
            City.SetPK("CityID");
            City.fldDescription.FieldName = "Name";
            // GetTable answers every table number with tblCity's definition.
            var Handler = new ServerHandler() { GetTable = No => City };
            var Fresh = new LookupRequest() { TableNo = 3, Filter = "CityID > 1" };
            // A refresh time a day ahead is newer than any stamp, so this request counts as
            // current and gets no table back.
            var Current = new LookupRequest() { TableNo = 4, dtmRefreshed = DateTime.Now.AddDays(1) };

            DataSet ds;
            using (var cn = new SqlConnection(Cs))
            {
                cn.Open();
                // Table 4 has a stamp and table 3 has none. Fetching table 3 adds its stamp, which
                // brings the count to 2.
                new SqlCommand("INSERT INTO metaTableUpdates VALUES (4, '2024-01-01')", cn).ExecuteNonQuery();
                ds = Handler.GetLookups(new[] { Fresh, Current }, cn);
                Assert.Equal(2, Convert.ToInt32(new SqlCommand("SELECT COUNT(*) FROM metaTableUpdates", cn).ExecuteScalar()));
            }

            var t = Assert.Single(ds.Tables.Cast<DataTable>());
            // Result tables are named from Tbl0 upward and carry the key column and the request
            // key in ExtendedProperties.
            Assert.Equal("Tbl0", t.TableName);
            // The filter CityID > 1 leaves only Rome.
            Assert.Equal("Rome", Assert.Single(t.Rows.Cast<DataRow>())["Name"]);
            Assert.Equal("CityID", t.ExtendedProperties["fldPK"]);
            Assert.Equal(Fresh.KeyForItem, t.ExtendedProperties[ServerHandler.cnstTableKey]);
        }
    
        [Fact]
        public void Records_AreInsertedOrUpdatedWithParentKeyAndGetTheirNewID()
        {
            var Old = new Person() { ID = 1, Name = "Ann", Active = true, City = new BrareNex.Common.LookupValue(2, "Rome") };
            var New = new Person() { Name = "Bob", Born = new DateTime(1990, 5, 6), City = new BrareNex.Common.LookupValue(1, "Oslo"), Note = "first" };
            var Info = new DatabaseTable() { TableName = "tblPerson" };
            // SetPK names the column that ID is matched against and receives its new value from.
            Info.SetPK("PersonID");
            DataTable t;
            using (var cn = new SqlConnection(Cs))
            {
                cn.Open();
                // One row already exists with identity 1, so Old overwrites it and keeps ID 1, and
                // New is inserted with ID 2.
                new SqlCommand("CREATE TABLE tblPerson (PersonID int IDENTITY(1,1) PRIMARY KEY, FullName nvarchar(50), dtmBorn date, Active tinyint, CityID int, Note nvarchar(50), CompanyID int);" +
                    "INSERT INTO tblPerson (FullName, Active) VALUES ('x', 0)", cn).ExecuteNonQuery();
                // The extra field is written with the records; the updated row gets CompanyID 9.
                new IRecord[] { Old, New }.UpdateDatabase(Info, new[] { new DataFieldBase("CompanyID", SqlDbType.Int, 9) }, new SqlContext(cn));
                t = new SqlCommand("SELECT * FROM tblPerson ORDER BY PersonID", cn).SQLRead();
            }

            // The identity returned by the INSERT is written back into New.ID.
            Assert.Equal(2, New.ID);
            Assert.Equal(2, t.Rows.Count);
            Assert.Equal(new object[] { "Ann", 1, 2, 9 }, new[] { t.Rows[0]["FullName"], Convert.ToInt32(t.Rows[0]["Active"]), Convert.ToInt32(t.Rows[0]["CityID"]), Convert.ToInt32(t.Rows[0]["CompanyID"]) });
            Assert.Equal("Bob", t.Rows[1]["FullName"]);
            Assert.Equal("first", t.Rows[1]["Note"]);
            Assert.Equal(new DateTime(1990, 5, 6), Convert.ToDateTime(t.Rows[1]["dtmBorn"]));
        }
    }
}
