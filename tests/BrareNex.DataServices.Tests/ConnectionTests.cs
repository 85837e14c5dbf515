/*
 * Tests that a connection survives being flattened to one string and rebuilt as the matching typed
 * connection. It also tests that the named server list writes its connections encrypted and gives
 * them back only under the same key.
 */
using System;
using System.Data.SqlClient;
using System.IO;
using BrareNex.Libraries;
using Xunit;
using CT = BrareNex.DataServices.ConnectionTypes;

namespace BrareNex.DataServices.Tests
{
    /// <summary>Connections stored as one string, and the named server list.</summary>
    public class ConnectionTests : IDisposable
    {
        /// <summary>
        /// xUnit makes a new instance for each test and calls Dispose after it, so every test gets
        /// its own empty folder, which is then deleted.
        /// </summary>
        private readonly TempFolder Tmp = new TempFolder();
        public void Dispose() => Tmp.Dispose();

        [Fact]
        public void OneString_RoundTripGivesTheStrongType()
        {
            var Csv = new CT.Csv("/data/in.csv", new[] { "\"", ",", "\"" });
            // NewFromOneString picks the concrete class from the text, so the rebuilt object is a
            // Csv again and keeps all three delimiter entries.
            var Back = dbConnectionBase.NewFromOneString(Csv.ToOneString());
            Assert.Equal(new[] { "\"", ",", "\"" }, Assert.IsType<CT.Csv>(Back).Delimiters);

            var Sql = new dbConnectionBase(DataSourceTypeEnum.SqlServer, "Data Source=127.0.0.1,1;Initial Catalog=Sales", "SELECT 1");
            // The separator given to ToOneString must also be given to NewFromOneString. The
            // SqlServer type comes back with the query held as DataSource.
            var Conn = dbConnectionBase.NewFromOneString(Sql.ToOneString("|"), "|");
            Assert.IsType<CT.SqlServer>(Conn);
            Assert.Equal("SELECT 1", Conn.DataSource);
            // Database here reports the Initial Catalog from the connection string, so the test
            // needs no server.
            var cn = Assert.IsType<SqlConnection>(Conn.AsSqlServer().CreateConnection());
            Assert.Equal("Sales", cn.Database);

            // Text that does not hold three parts gives an empty connection.
            Assert.True(dbConnectionBase.NewFromOneString("garbage").IsEmpty);
        }

        [Fact]
        public void DataConnectionList_SavesEncryptedAndLoadsOnlyWithTheKey()
        {
            var f = Tmp.File_("Servers.dcl");
            var List = new DataConnectionList("key-1");
            List.Set("Main", new CT.SqlServer("Data Source=127.0.0.1,1433;User ID=sa;Password=Secret-1;Initial Catalog=master"));
            List.Set("Spare", new CT.SqlServer("Data Source=127.0.0.1,1434;Integrated Security=true"));
            // Spare is removed before saving, so only Main should reach the file.
            List.Remove("Spare");
            List.SaveTo(f);
            // The raw file text must not show the password.
            Assert.DoesNotContain("Secret-1", System.IO.File.ReadAllText(f));

            var Loaded = new DataConnectionList(f, "key-1");
            Assert.Equal(new[] { "Main" }, Loaded.Names());
            // Get takes a database name as its second argument. The connection string it returns
            // has that name as Initial Catalog and the password in readable form again.
            var Db = Assert.IsType<CT.SqlServer>(Loaded.Get("Main", "Sales"));
            var csb = new SqlConnectionStringBuilder(Db.ConnectionString);
            Assert.Equal("Sales", csb.InitialCatalog);
            Assert.Equal("Secret-1", csb.Password);
            Assert.True(Loaded.Get("Unknown", "Sales").IsEmpty);

            // With the wrong key the names still load, but Get gives an empty connection instead
            // of throwing.
            var Wrong = new DataConnectionList(f, "key-2");
            Assert.Equal(new[] { "Main" }, Wrong.Names());
            Assert.True(Wrong.Get("Main", "Sales").IsEmpty);
        }
    }
}
