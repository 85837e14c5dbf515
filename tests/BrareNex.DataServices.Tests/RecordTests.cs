/*
 * Defines Person, a record whose properties are mapped to tblPerson columns by field attributes,
 * and tests that mapping both ways without a database. LoadFrom copies a DataRow into the
 * properties. Database.Record turns the object into an UPDATE when the key is set and an INSERT
 * when it is -1, and ToDataTable turns records back into a typed table. A second test checks which
 * lookup requests ServerHandler builds from filter fields and cached refresh times.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using BrareNex.Common;
using BrareNex.Common.Data;
using BrareNex.Common.ManagerForms;
using BrareNex.Common.Transport;
using BrareNex.DataServices.Attributes;
using BrareNex.DataServices.Caching;
using BrareNex.DataServices.Database;
using BrareNex.DataServices.Extensions;
using BrareNex.Libraries.ServerObjects;
using Xunit;

namespace BrareNex.DataServices.Tests
{
    [DataRecord(7, "tblPerson")]
    public class Person : IRecord
    {
        /// <summary>
        /// PersonID is the key. With the default -1 the builder writes an INSERT; with any other
        /// value it writes an UPDATE matched on PersonID.
        /// </summary>
        [PrimaryKey, IntField("PersonID", SqlIntType.Int, Save = true)]
        public int ID { get; set; } = -1;
        /// <summary>
        /// MaxLength 5 cuts longer text when commands are built, so "Alexander" is sent as "Alexa".
        /// </summary>
        [StrField("FullName", Save = true, MaxLength = 5)]
        public string Name { get; set; } = "";
        [DateField("dtmBorn", SqlDateType.Date, false, Save = true, AllowNull = true)]
        public DateTime? Born { get; set; }
        /// <summary>
        /// Read from a byte column, where 1 gives true, and written back as 1.
        /// </summary>
        [BoolField("Active", Save = true)]
        public bool Active { get; set; }
        /// <summary>
        /// Two columns, the ID and its text, load into one LookupValue, but only CityID appears in
        /// the commands.
        /// </summary>
        [LookupField("CityID", "CityName", Save = true)]
        public LookupValue City { get; set; }
        /// <summary>
        /// SaveOnNewOnly puts Note in the INSERT column list and keeps it out of the UPDATE.
        /// </summary>
        [StrField("Note", SaveOnNewOnly = true)]
        public string Note { get; set; } = "";
    }

    /// <summary>Record attributes: objects loaded from rows and written back as commands.</summary>
    public class RecordTests
    {
        private static DataRow PersonRow()
        {
            var t = new DataTable("tblPerson");
            t.Columns.Add("PersonID", typeof(int));
            t.Columns.Add("FullName", typeof(string));
            t.Columns.Add("dtmBorn", typeof(DateTime));
            t.Columns.Add("Active", typeof(byte));
            t.Columns.Add("CityID", typeof(int));
            t.Columns.Add("CityName", typeof(string));
            t.Columns.Add("Note", typeof(string));
            // dtmBorn is DBNull, so loading must leave Born null, and Active arrives as a byte,
            // not a bool.
            return t.Rows.Add(5, "Ann", DBNull.Value, (byte)1, 3, "Oslo", "kept");
        }

        [Fact]
        public void Record_LoadsFromRowAndBuildsUpdateOrInsert()
        {
            var p = new Person();
            p.LoadFrom(PersonRow());
            Assert.Equal(5, p.ID);
            Assert.Null(p.Born);
            Assert.True(p.Active);
            Assert.Equal(3, p.City.ID);
            Assert.Equal("Oslo", p.City.Text);

            var Info = new DatabaseTable() { TableName = "tblPerson" };
            p.Name = "Alexander";
            // The key goes only in WHERE, and the saved fields follow their declaration order.
            SqlCommand Upd = new Database.Record(p, false).ToCommandBuilder(Info).ToSqlCommand();
            Assert.Equal("UPDATE tblPerson SET FullName = @FullName, dtmBorn = @dtmBorn, Active = @Active, CityID = @CityID WHERE PersonID = @PersonID", Upd.CommandText);
            Assert.Equal("Alexa", Upd.Parameters["@FullName"].Value);
            // A null Born is still sent, as DBNull.
            Assert.Equal(DBNull.Value, Upd.Parameters["@dtmBorn"].Value);

            p.ID = -1;
            p.Born = new DateTime(2000, 1, 2, 10, 30, 0);
            var Ins = new Database.Record(p, false).ToCommandBuilder(Info).ToSqlCommand();
            // ToInlineSql(false) writes values as literals. Born is declared as a Date, so 10:30
            // becomes 00:00:00, and the trailing SELECT returns the new identity.
            Assert.Equal("INSERT INTO tblPerson (FullName, dtmBorn, Active, CityID, Note) VALUES ('Alexa', '2000-01-02 00:00:00', 1, 3, 'kept');SELECT CAST(SCOPE_IDENTITY() AS int)",
                Ins.ToInlineSql(false));
            // Without the argument, each parameter is first declared with its SQL type and value.
            Assert.StartsWith("DECLARE @FullName NVarChar(8000) = 'Alexa'", Ins.ToInlineSql());

            // The table name comes from the record attribute, and dtmBorn is typed DateTime
            // although Born is nullable.
            var Tbl = new[] { (IRecord)p }.ToDataTable();
            Assert.Equal("tblPerson", Tbl.TableName);
            Assert.Equal(typeof(DateTime), Tbl.Columns["dtmBorn"].DataType);
            Assert.Equal("Alexa", Tbl.Rows[0]["FullName"]);
        }

        [Fact]
        public void ServerHandler_BuildsOneRequestPerLookupColumnPairWithCachedTimes()
        {
            // Only ColumnPair filters with a lookup table yield requests. The two city filters
            // share table 3 and its filter, so five filters give two requests.
            var Filters = new[]
            {
                new FilterField() { FieldName = "CityID", FilterType = FilterTypeEnum.ColumnPair, LookupTableNo = 3, LookupFilter = "Active = 1" },
                new FilterField() { FieldName = "HomeCityID", FilterType = FilterTypeEnum.ColumnPair, LookupTableNo = 3, LookupFilter = "Active = 1" },
                new FilterField() { FieldName = "Name", FilterType = FilterTypeEnum.ColumnPair },
                new FilterField() { FieldName = "TypeID", FilterType = FilterTypeEnum.Input_Control, LookupTableNo = 4 },
                new FilterField() { FieldName = "ShopID", FilterType = FilterTypeEnum.ColumnPair, LookupTableNo = 5 },
            };
            var Cached = new LookupRequest() { TableNo = 3, Filter = "Active = 1" };

            // Cached times are keyed by KeyForItem of table number and filter. Table 3 takes the
            // stored time as dtmRefreshed, while table 5 has none and stays null.
            var Reqs = ServerHandler.BuildLookupRequests(Filters, new[] { new Object<DateTime>(Cached.KeyForItem, new DateTime(2024, 5, 1)) });

            Assert.Equal(2, Reqs.Count);
            Assert.Equal(3, Reqs[0].TableNo);
            Assert.Equal(new DateTime(2024, 5, 1), Reqs[0].dtmRefreshed);
            Assert.Equal(5, Reqs[1].TableNo);
            Assert.Null(Reqs[1].dtmRefreshed);
        }
    }
}
