/*
 * Tests the ODBC path end to end against a SQLite database file. Rows are written through
 * CommandBuilder on a raw OdbcConnection, then read back through the ODBC connection type. The
 * unixODBC manager and the SQLite ODBC driver must be installed.
 */
using System;
using System.Data;
using System.Data.Odbc;
using System.IO;
using System.Linq;
using BrareNex.DataServices.DataHelpers;
using BrareNex.Libraries;
using Xunit;
using CT = BrareNex.DataServices.ConnectionTypes;

namespace BrareNex.DataServices.Tests
{
    /// <summary>ODBC through unixODBC and the SQLite driver (Debian: unixodbc, libsqliteodbc).</summary>
    public class OdbcTests : IDisposable
    {
        private readonly TempFolder Tmp = new TempFolder();
        public void Dispose() => Tmp.Dispose();

        private static string SqliteDriver()
        {
            // Searches each multiarch folder under /usr/lib, then /usr/lib itself. The first
            // existing driver file wins, and if none is found it throws with the install hint.
            var Dirs = Directory.GetDirectories("/usr/lib", "*-linux-gnu").Concat(new[] { "/usr/lib" });
            return Dirs.Select(d => Path.Combine(d, "odbc", "libsqlite3odbc.so")).FirstOrDefault(System.IO.File.Exists)
                ?? throw new InvalidOperationException("SQLite ODBC driver missing: apt-get install unixodbc libsqliteodbc");
        }

        [Fact]
        public void Odbc_CommandBuilderWritesRowsAndTableIsReadIntoDataSet()
        {
            // Driver is given as the library path found above, and the database file lives in the
            // temporary folder.
            string cs = $"Driver={SqliteDriver()};Database={Tmp.File_("shop.db")}";
            using (var cn = new OdbcConnection(cs))
            {
                cn.Open();
                new OdbcCommand("CREATE TABLE items (id INTEGER, name TEXT)", cn).ExecuteNonQuery();
                // ODBC takes positional markers; the fields are bound in the order they were added.
                var cb = new CommandBuilder("items");
                // {0} takes the table name given to the constructor. The four fields fill the four
                // question marks in the order listed.
                cb.Add("INSERT INTO {0} (id, name) VALUES (?, ?), (?, ?)", new[] {
                    new DataFieldBase("id0", SqlDbType.Int, 1), new DataFieldBase("name0", SqlDbType.VarChar, "bolt"),
                    new DataFieldBase("id1", SqlDbType.Int, 2), new DataFieldBase("name1", SqlDbType.VarChar, "nut") });
                cb.Execute(cn);
            }

            var Src = new CT.ODBC(cs, "items");
            // TestConnection must succeed first. GetDataTable then reads the items table named as
            // the source.
            Assert.True(Src.GetProvider().TestConnection());
            DataTable t = Src.GetDataTable();

            Assert.Equal(2, t.Rows.Count);
            Assert.Equal("nut", t.Rows[1]["name"]);
            Assert.Equal("1", t.Rows[0]["id"].ToString());
        }
    }
}
