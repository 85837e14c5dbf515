/*
 * Tests the filter helpers. WhereClauseBuilder turns fields and values into parameterized or
 * inline SQL, and WhereClause cleans filter text and combines with required filters. DateRange and
 * NumberRange hold bounds, and Operator parses operator text and matches LIKE patterns. Sample
 * builds one builder that is used both for the parameter test and for the dataset round trip.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using BrareNex.Common;
using BrareNex.Common.Data;
using BrareNex.Common.ManagerForms;
using Xunit;

namespace BrareNex.Tests
{
    public class WhereClauseTests
    {
        /// <summary>
        /// Two Status values give an IN list and the text Jo gives a LIKE. Age gets a Starts_With
        /// value plus a null value, and these two are joined with OR inside parentheses.
        /// </summary>
        private static WhereClauseBuilder Sample()
        {
            var b = new WhereClauseBuilder();
            b.AddField("Status", SqlDbType.Int).AddValues(new[] { 1, 2 });
            b.AddField("Name", SqlDbType.VarChar).AddValue("Jo");
            var age = b.AddField("Age", SqlDbType.Int);
            age.AddValue(5, FilterOperatorEnum.Starts_With);
            age.AddValueNull();
            return b;
        }

        [Fact]
        public void Filter_values_become_sql_with_parameters()
        {
            SqlCommand cmd = Sample().Build().ToSqlCommand("People", null);
            // Parameter names are the field, an underscore, value group 0, and for IN members an i
            // plus the index, as in @Status_0i0 and @Status_0i1.
            Assert.Equal("SELECT * FROM People WHERE Status IN (@Status_0i0, @Status_0i1) AND Name LIKE @Name_0 AND (Age > @Age_0 OR Age IS NULL)", cmd.CommandText);
            var p = cmd.Parameters.Cast<SqlParameter>().ToDictionary(x => x.ParameterName, x => x.Value.ToString());
            // A text value given with no operator becomes a LIKE on Jo%.
            Assert.Equal("Jo%", p["@Name_0"]);
            Assert.Equal("2", p["@Status_0i1"]);
            Assert.Equal("5", p["@Age_0"]);
        }

        [Fact]
        public void A_required_filter_stays_apart_from_a_filter_with_OR()
        {
            var dt = new BrareNex.Libraries.ServerObjects.DatabaseTable { TableName = "People", RequiredFilter = "Owner = 7" };
            var req = new WhereClause("Status = 1 OR Status = 2").ToDataListRequest();
            // Each part is parenthesized; unbracketed, Owner = 7 AND Status = 1 OR Status = 2
            // would also match Status 2 rows of any owner.
            Assert.Equal("SELECT * FROM People WHERE (Owner = 7) AND (Status = 1 OR Status = 2)", req.ToInlineSQL(dt));
            Assert.Equal("SELECT * FROM People WHERE (Owner = 7) AND (Status = 1 OR Status = 2)", req.ToSqlCommand(dt, null).CommandText);
        }

        [Fact]
        public void Builder_survives_a_dataset_round_trip_and_inlines_quoted_values()
        {
            var b = new WhereClauseBuilder();
            b.FromDataSet(Sample().ToDataSet());
            b.AddField("Code", SqlDbType.VarChar).AddValue("O'Neil", FilterOperatorEnum.Equals);
            // A single quote is doubled, so O'Neil becomes 'O''Neil'.
            Assert.Equal("Status IN (1, 2) AND Name LIKE 'Jo%' AND (Age > 5 OR Age IS NULL) AND Code = 'O''Neil'", b.Build().ToInlineSQL());

            var many = new WhereClauseBuilder();
            many.AddField("Status", SqlDbType.Int).AddValues(Enumerable.Range(1, 11).ToArray());
            Assert.Equal("Status IN (1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11)", many.Build().ToInlineSQL());
        }

        [Fact]
        public void A_date_value_covers_the_whole_day_and_ranges_use_greater_equal()
        {
            var b = new WhereClauseBuilder();
            b.AddField("dtm", SqlDbType.DateTime).AddValue(new WhereClauseBuilder.FieldValue(new DateTime(2024, 1, 5, 10, 0, 0)));
            // A date value with a 10:00 time widens to the whole day, from 00:00:00 to 23:59:59.
            Assert.Equal("(dtm >= '2024-01-05 00:00:00') AND (dtm <= '2024-01-05 23:59:59')", b.Build().ToInlineSQL());

            var until = new WhereClauseBuilder();
            until.AddField("dtm", SqlDbType.DateTime).AddValue(null, new DateTime(2024, 1, 5));
            // With only an upper bound, a single <= at the end of that day is written.
            Assert.Equal("dtm <= '2024-01-05 23:59:59'", until.Build().ToInlineSQL());

            var r = new WhereClauseBuilder();
            r.AddField("Amount", SqlDbType.Decimal).AddValue((double?)1.5, null);
            Assert.Equal("Amount >= 1.5", r.Build().ToInlineSQL());
        }

        [Fact]
        public void A_trailing_and_or_is_dropped_in_any_case()
        {
            // The leading WHERE is dropped, and the result keeps a single AND between the two
            // conditions.
            var w = new WhereClause("WHERE Status = 1 AND");
            w.Append("Qty > 3");
            Assert.Equal("Status = 1 AND Qty > 3", w.FilterString);
            // Lowercase where and a mixed-case trailing Or are handled the same way.
            Assert.Equal("Status = 1", new WhereClause("where Status = 1 Or").FilterString);
        }
    }

    public class RangeAndOperatorTests
    {
        [Fact]
        public void DateRange_builds_sql_and_sorts_to_whole_days()
        {
            var r = new DateRange(new DateTime(2024, 3, 31, 8, 0, 0), new DateTime(2024, 3, 1, 9, 0, 0));
            // Sort(true) swaps reversed bounds and widens them to whole days, so 08:00 on the 31st
            // and 09:00 on the 1st give the 1st at 00:00 and the 31st at 23:59:59.
            var s = r.Sort(true);
            Assert.Equal(new DateTime(2024, 3, 1), s.From);
            Assert.Equal(new DateTime(2024, 3, 31, 23, 59, 59), s.To);
            Assert.True(s.Contains(new DateTime(2024, 3, 31, 12, 0, 0)));
            Assert.Equal("((dtm >= '2024-03-01') AND (dtm <= '2024-03-31'))", s.ToSqlString("dtm"));
            Assert.Equal("(dtm IS NULL)", new DateRange().ToSqlString("dtm"));

            var w = new WhereClause();
            // With only From set, the one condition uses @ plus the given name, and its value
            // drops the 08:00 time.
            new DateRange(new DateTime(2024, 3, 1, 8, 0, 0)).BuildFilter(w, "dtm", "From", "To");
            Assert.Equal("(dtm >= @From)", w.FilterString);
            Assert.Equal(new DateTime(2024, 3, 1), w.Parameters["@From"].Value);
        }

        [Fact]
        public void NumberRange_contains_reversed_bounds_and_formats()
        {
            var r = new NumberRange<int>(10, 5);
            Assert.True(r.Contains(7));
            Assert.False(r.Contains(11));
            Assert.Equal(">= 3", new NumberRange<int>(3).ToString());
            Assert.Equal("Not Specified", new NumberRange<int>().ToString());
            // 3 of 8 is 37.5 percent, which comes back as 38; a second value of zero gives 0.
            Assert.Equal(38m, new NumberRange<decimal>(3, 8).AsPercentage());
            Assert.Equal(0m, new NumberRange<decimal>(3, 0).AsPercentage());
        }

        [Fact]
        public void Operators_parse_compare_and_match_like_patterns()
        {
            // Spaces inside the symbol are ignored, and unknown text gives None.
            Assert.Equal(OperatorEnum.Not_Equal, Operator.FromString(" < > "));
            Assert.Equal(OperatorEnum.None, Operator.FromString("~"));
            // % matches any run and _ matches one character, and case is ignored, so h%l_o matches
            // Hello.
            Assert.True(Operator.Like("Hello", "h%l_o"));
            Assert.True(Operator.Like("abc", "[^x]bc"));
            Assert.False(Operator.Like("abc", "[x-z]bc"));
            // A pattern must match the whole text, so ab fails on abb.
            Assert.False(Operator.Like("abb", "ab"));
            Assert.True(Operator.Like("Eve", "[aeiou]v[aeiou]"));
            // A leading % must give way to later characters, so in aab it takes only the first a.
            Assert.True(Operator.Like("aab", "%ab"));
            Assert.True(Operator.Like("aab", "%a[bc]"));
            Assert.True(Operator.CompareNumeric(5m, ">", 5m));
            // A null value compares equal to 0.
            Assert.True(Operator.CompareNumeric((decimal?)null, "=", 0m));
            Assert.False(Operator.CompareNumeric(4.0, "~", 4.0));
            Assert.Equal(new DateTime(2024, 2, 1), Operator.DateFromString("2024-02-01", "yyyy-MM-dd"));
        }
    }
}
