/*
 * Checks the conversion and text helpers in BrareNex.Common.Extensions. Each test calls the
 * extension methods, or their static forms on StringExt, ObjectsExt, DataTypesExt and dbx, on
 * literal inputs and compares each result with a fixed value. The tests share no state and can run
 * in any order. Together they pin down the fallback rule: a default argument comes back for DBNull
 * or unreadable input, unless a throw flag asks for an exception instead.
 */
using System;
using System.Collections.Generic;
using System.Data;
using BrareNex.Common;
using BrareNex.Common.Extensions;
using Xunit;

namespace BrareNex.Tests
{
    public class ExtensionsTests
    {
        [Fact]
        public void Integer_conversions_read_numbers_text_bools_and_fall_back_on_null()
        {
            Assert.Equal(42, "42".ToInt());
            // Surrounding spaces do not stop the parse, so " 5 " reads as 5 and the default 0 is
            // not used.
            Assert.Equal(5, dbx.ToInt(" 5 ", 0));
            Assert.Equal(1, true.ToInt());
            Assert.Equal(7, DBNull.Value.ToInt(7));
            Assert.Equal(7, "abc".ToInt(7));
            // A long value that fits is narrowed to short, so 12L gives 12.
            Assert.Equal((short)12, dbx.ToInt16(12L, 0));
            // Three billion is above int's maximum of 2,147,483,647. ToInt64 reads it, but ToInt
            // returns its default of -1 instead of overflowing.
            Assert.Equal(3000000000L, "3000000000".ToInt64());
            Assert.Equal(-1, "3000000000".ToInt(-1));
            Assert.Equal(2.5m, dbx.ToDecimal("2.5", 0m));
            // The third argument turns the silent fallback into an exception, so unreadable text
            // raises FormatException.
            Assert.Throws<FormatException>(() => "abc".ToInt(0, true));
        }

        [Fact]
        public void ToBool_takes_bools_numbers_and_text()
        {
            Assert.True(true.ToBool());
            Assert.True(1.ToBool());
            // A default of true does not override a real 0. The default is used for DBNull, as the
            // DBNull check further down shows, not for a value that can be read.
            Assert.False(0.ToBool(true));
            Assert.True("True".ToBool());
            Assert.True("1".ToBool());
            // "Y" counts as true, along with "True" and "1".
            Assert.True("Y".ToBool());
            Assert.False("false".ToBool(true));
            Assert.True(DBNull.Value.ToBool(true));
            // Text that cannot be read gives false when no default is passed.
            Assert.False(dbx.ToBool("nonsense"));
        }

        [Fact]
        public void OnNull_IsNull_and_IsEmpty_treat_null_and_DBNull_alike()
        {
            object dbNull = DBNull.Value;
            // OnNull swaps DBNull for the given 5000, which ToInt then reads.
            Assert.Equal(5000, dbNull.OnNull(5000).ToInt());
            Assert.Equal("x", ((object)"x").OnNull("").ToString());
            // A real null is replaced in the same way as DBNull.
            Assert.Equal("", ObjectsExt.OnNull((object)null, "").ToString());
            Assert.True(dbNull.IsNull());
            // An empty string is not null, while IsEmpty also counts whitespace-only text, null
            // and DBNull as empty.
            Assert.False("".IsNull());
            Assert.True(StringExt.IsEmpty("  "));
            Assert.True(((string)null).IsEmpty());
            Assert.True(dbNull.IsEmpty());
            Assert.False("a".IsEmpty());
            Assert.True("a".IsNotEmpty());
            // A single space counts as empty here too, so the default "def" comes back.
            Assert.Equal("def", " ".OnEmpty("def"));
        }

        [Fact]
        public void ToString_joins_items_with_separator_prefix_and_empty_text()
        {
            // The separator goes only between items, so there is none after the last one.
            Assert.Equal("1, 2, 3", new[] { 1, 2, 3 }.ToString(", "));
            // An empty list yields the given empty text "-1" instead of an empty string.
            Assert.Equal("-1", new List<int>().ToString(", ", "-1"));
            // With "*." as the prefix, an item that already starts with it is not prefixed twice:
            // "jpg" becomes "*.jpg" while "*.png" stays as it is.
            Assert.Equal("*.jpg;*.png", StringExt.ToString(new[] { "jpg", "*.png" }, ";", "", "*.", "", "*.", ""));
            // Each item gets the "- " prefix and the line break goes between items, giving two
            // bulleted lines.
            Assert.Equal("- a\r\n- b", new[] { "a", "b" }.ToString("\r\n", "", "- "));
        }

        [Fact]
        public void String_helpers_add_remove_cut_and_replace()
        {
            // StartsWithAdd adds the prefix only when it is missing, so a second call changes
            // nothing.
            Assert.Equal("@ID", "ID".StartsWithAdd("@"));
            Assert.Equal("@ID", "@ID".StartsWithAdd("@"));
            Assert.Equal("http://h/", "http://h".EndsWithAdd("/"));
            Assert.Equal("a = 1", "a = 1 and".EndsWithRemove(" and"));
            Assert.Equal("ab", "abc".MaxLength(2));
            // A limit of 0 returns the whole text rather than cutting it to nothing.
            Assert.Equal("abc", "abc".MaxLength(0));
            // The match ignores case, so the lower-case pattern removes the upper-case words.
            Assert.Equal("x = 1", "INSERT INTO x = 1".ReplaceInv("insert into ", ""));
            Assert.True("a(b".ContainsAny("(", ")"));
            Assert.False(StringExt.ContainsAny("ab", new[] { "c" }));
            Assert.True("12".IsInteger());
            Assert.False("1.2".IsInteger());
            // Enum names match regardless of case, and an unknown name returns the given default.
            Assert.Equal(DayOfWeek.Monday, "monday".ToEnum(DayOfWeek.Sunday));
            Assert.Equal(DayOfWeek.Sunday, "noday".ToEnum(DayOfWeek.Sunday));
            // The empty piece after the trailing comma is left out and " 2" still converts, so the
            // list is 1, 2.
            Assert.Equal(new List<int> { 1, 2 }, "1, 2,".SplitToList<int>(","));
        }

        [Fact]
        public void Dates_parse_format_and_move()
        {
            // An explicit format reads day-first text, including a leap day.
            Assert.Equal(new DateTime(2024, 2, 29), "29.02.2024".ToDateTime("dd.MM.yyyy"));
            // Unreadable text with no default gives null, while the dbx form with a default
            // returns that default.
            Assert.Null("not a date".ToDateTime());
            Assert.Equal(new DateTime(2000, 1, 1), dbx.ToDateTime("garbage", new DateTime(2000, 1, 1)));
            var d = new DateTime(2024, 1, 31, 13, 45, 10);
            // DateOnly drops the time part, and Time replaces it with the given hour, minute and
            // second.
            Assert.Equal(new DateTime(2024, 1, 31), d.DateOnly());
            Assert.Equal(new DateTime(2024, 1, 31, 23, 59, 59), d.Time(23, 59, 59));
            // Adding one month to the 31st clamps to the last day of the next month, here the 29th
            // of a leap year, and keeps the time of day.
            Assert.Equal(new DateTime(2024, 2, 29, 13, 45, 10), ((DateTime?)d).Add(1, DatePartEnum.month));
            Assert.Equal("2024-01-31", DataTypesExt.ToString((DateTime?)d, "yyyy-MM-dd", "NULL"));
            // A null date gives the supplied null text instead of a formatted value.
            Assert.Equal("NULL", DataTypesExt.ToString((DateTime?)null, "yyyy-MM-dd", "NULL"));
        }

        [Fact]
        public void ToSqlValue_gives_DBNull_or_the_date()
        {
            var d = new DateTime(2024, 5, 6, 7, 8, 9);
            // A null date maps to DBNull.Value, a real date is kept as it is, and passing true
            // keeps only its date part.
            Assert.Equal(DBNull.Value, ((DateTime?)null).ToSqlValue());
            Assert.Equal(d, ((DateTime?)d).ToSqlValue());
            Assert.Equal(d.Date, ((DateTime?)d).ToSqlValue(true));
        }

        [Fact]
        public void Sql_types_are_classified_and_mapped()
        {
            Assert.True(SqlDbType.SmallDateTime.IsDateTime());
            Assert.True(SqlDbType.NVarChar.IsString());
            Assert.True(SqlDbType.Money.IsDecimal());
            Assert.True(SqlDbType.Int.IsNumeric());
            // Bit is not counted as numeric, although Int is.
            Assert.False(SqlDbType.Bit.IsNumeric());
            Assert.Equal(typeof(short), SqlDbType.SmallInt.ToSystemType());
            // A nullable type maps as its underlying type, and a type with no match gives Variant.
            Assert.Equal(SqlDbType.Int, typeof(int?).ToSqlDbType());
            Assert.Equal(SqlDbType.Variant, typeof(Uri).ToSqlDbType());
            // The text is converted to the CLR type behind the SqlDbType; Assert.Equal compares
            // with a boxed int, so "12" must become the int 12.
            Assert.Equal(12, "12".CastToSqlValue(SqlDbType.Int));
            Assert.True(SqlDbType.Int.IsIn(SqlDbType.BigInt, SqlDbType.Int));
            // OnReplaceWith returns the replacement when the value equals the first argument.
            Assert.Equal(SqlDbType.TinyInt, SqlDbType.Bit.OnReplaceWith(SqlDbType.Bit, SqlDbType.TinyInt));
        }

        [Fact]
        public void GetValue_fills_row_tags_with_format_and_defaults()
        {
            var t = new DataTable();
            t.Columns.Add("Name");
            t.Columns.Add("Amount", typeof(decimal));
            t.Columns.Add("Note");
            var row = t.Rows.Add("Ann", 3.5m, DBNull.Value);
            // A plain column name returns the column's value.
            Assert.Equal("Ann", row.GetValue("Name"));
            // In a template each [Column] tag is replaced. After "|:" comes a number format, so
            // 3.5 shows as 3.50; after a comma comes the text for DBNull, so Note shows as "none".
            Assert.Equal("Ann: 3.50 (none)", dbx.GetValue(row, "[Name]: [Amount|:0.00] ([Note,none])"));
            // With the flag false, a tag naming no column is left in the text as written.
            Assert.Equal("x [Missing] y", row.GetValue("x [Missing] y", false));
            // With the flag true the unknown tag is replaced. The last two arguments set the
            // markers, so here "|;" introduces the fallback text "n/a".
            Assert.Equal("x n/a y", row.GetValue("x [Missing|;n/a] y", true, "|;", "|:"));
        }

        [Fact]
        public void ToDictionaryObj_reads_anonymous_object_members()
        {
            // The members of an anonymous object become dictionary keys that hold their values.
            var d = new { id = 5, name = "x" }.ToDictionaryObj();
            Assert.Equal(5, d["id"]);
            Assert.Equal("x", d["name"]);
            // Get on a missing key returns the given default rather than throwing.
            Assert.Equal(0, new Dictionary<string, object>().Get("IgnoreRequiredFields", (object)0));
        }
    }
}
