/*
 * Holds an optional start and end date and turns them into display text, SQL filter text with or
 * without parameters, containment and comparison answers, and a day count that can skip weekends
 * and listed dates. Every method reads From and To fresh and treats them as independent, so either
 * bound may be missing and they may be in either order. Only Sort swaps reversed bounds, and it
 * returns a new instance. The SQL builders share one pattern: start from the OnNull text, then
 * replace it with the inclusive condition for whichever bounds are set.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Runtime.Serialization;

using BrareNex.Common;
using BrareNex.Common.Extensions;
using BrareNex.Common.Data;

namespace BrareNex.Common
{
	/// <summary>
	/// An unset bound means that side is open, and comparing with a single DateTime is defined as
	/// containment.
	/// </summary>
	[Serializable]
	public class DateRange : IComparable<DateTime>, IEquatable<DateTime>, IEquatable<DateRange>
	{
		/// <summary>
		/// The bounds are serialized as optional fields, so data saved without them still loads,
		/// with both bounds null.
		/// </summary>
		[OptionalField]
		private DateTime? _From = default(DateTime?);
		public DateTime? From
		{
			get { return _From; }
			set { _From = value; }
		}
		
		[OptionalField]
		private DateTime? _To = default(DateTime?);
		public DateTime? To
		{
			get { return _To; }
			set { _To = value; }
		}
		
		public bool IsNull { get { return !From.HasValue && !To.HasValue; } }
		public bool IsSameDay
		{
			get
			{
				// True when both bounds are null, false when only one is set, and otherwise
				// compares the DateOnly of each bound.
				return (From.HasValue || To.HasValue) ? ((From.HasValue && To.HasValue) ? (From.Value.DateOnly() == To.Value.DateOnly()) : false) : true;
			}
		}
		
		public DateRange(DateTime? dtmStart = null, DateTime? dtmEnd = null)
		{
			this.From = dtmStart;
			this.To = dtmEnd;
		}
		
		/// <summary>
		/// A DBNull column leaves that bound null. Any other value goes through Convert.ToDateTime,
		/// which throws if the value cannot be converted.
		/// </summary>
		public DateRange(DataRow Row, string fldStartDate, string fldEndDate)
		{
			if (Convert.IsDBNull(Row[fldStartDate]) == false)	this.From = Convert.ToDateTime(Row[fldStartDate]);
			if (Convert.IsDBNull(Row[fldEndDate]) == false)		this.To = Convert.ToDateTime(Row[fldEndDate]);
		}
		
		public override string ToString() { return ToString("yyyy-MM-dd", "-", ""); }
		
		public string ToString(string Format, string RangeSep = "-", string NullValue = "")
		{
			// Equal bounds must match to the tick to give the "On" form. Bounds that differ only
			// in time fall through to the "From - To" form, even when the format hides the time.
			if (this.From.HasValue && this.To.HasValue)
				if (this.From.Value == this.To.Value)
					return "On " + this.From.Value.ToString(Format);
				else
					return this.From.Value.ToString(Format) + " " + RangeSep + " " + this.To.Value.ToString(Format);
			else if (this.From.HasValue)
				return "After " + this.From.Value.ToString(Format);
			else if (this.To.HasValue)
				return "Before " + this.To.Value.ToString(Format);
			else
				return NullValue;
		}
        
		public string ToRelativeString(string DayFormat = "d", string MonthFormat = "MMMM", string MonthFormatDiff = "MMMM", string RangeSep = "-", string NullValue = "", string FromPrefix = "After", string ToPrefix = "Before", bool IncludeTimes = false)
		{
			// A one-character format such as "d" is read by .NET as a standard format (short
			// date). The "%" prefix makes it the custom day-of-month specifier.
			if (DayFormat.Length == 1) DayFormat = "%" + DayFormat;

			if (this.From.HasValue && this.To.HasValue)
			{
				// Bounds whose Time(0, 0, 0) values match are shown as one day, with times added
				// only when IncludeTimes is set.
				if (this.To.Value.Time(0, 0, 0) == this.From.Value.Time(0, 0, 0))
				{
					if (IncludeTimes)
					{
						if (From.Value.ToString("HH:mm") == To.Value.ToString("HH:mm"))
							return "On " + this.From.Value.ToString(DayFormat + " " + MonthFormat + " @ HH:mm");
						else
							return "On " + this.From.Value.ToString(DayFormat + " " + MonthFormat + " @ HH:mm") + " - " + this.To.Value.ToString("HH:mm");
					}
					else
					{
						return "On " + this.From.Value.ToString(DayFormat + " " + MonthFormat);
					}
				}
				else if (this.To.Value.Subtract(this.From.Value).TotalDays < 31 && this.From.Value.Month == this.To.Value.Month && IncludeTimes == false)
				{
					return this.From.Value.ToString(DayFormat) + " " + RangeSep + " " + this.To.Value.ToString(DayFormat + " " + MonthFormat);
				}
				else
				{
					string tmpYear = "";
					// When the years differ, a year is forced into both bounds' month format
					// unless it already has "yy". In the same year, tmpYear puts the year only
					// after the end bound.
					if (this.From.Value.Year != this.To.Value.Year) { if (MonthFormatDiff.Contains("yy") == false) MonthFormatDiff += " yyyy"; } else tmpYear = " yyyy";
					if (IncludeTimes)
						return this.From.Value.ToString(DayFormat + " " + MonthFormatDiff + " @ HH:mm") + " " + RangeSep + " " + this.To.Value.ToString(DayFormat + " " + MonthFormatDiff + tmpYear + " @ HH:mm");
					else
						return this.From.Value.ToString(DayFormat + " " + MonthFormatDiff) + " " + RangeSep + " " + this.To.Value.ToString(DayFormat + " " + MonthFormatDiff + tmpYear);
				}
			}
			else if (this.From.HasValue)
				return FromPrefix + " " + this.From.Value.ToString(DayFormat + " " + MonthFormat + (MonthFormat.Contains("yy") ? "" : " yyyy") + (IncludeTimes ? " @ HH:mm" : ""));
			else if (this.To.HasValue)
				return ToPrefix + " " + this.To.Value.ToString(DayFormat + " " + MonthFormat + (MonthFormat.Contains("yy") ? "" : " yyyy") + (IncludeTimes ? " @ HH:mm" : ""));
			else
				return NullValue;
		}


		/// <summary>
		/// Dates are written as quoted literals in Format and joined into the text. FieldName and
		/// Format are inserted exactly as given. Both bounds are inclusive, and an empty Format
		/// falls back to yyyy-MM-dd.
		/// </summary>
		public string ToSqlString(string FieldName, string Format = "yyyy-MM-dd", string OnNull = "({0} IS NULL)")
		{
			if (Format == "") { Format = "yyyy-MM-dd"; }

			string ret = OnNull;
			// OnNull is used as given when it has no "{0}" placeholder, so a fixed text like "1=1"
			// also works.
			if (OnNull.Contains("{0}")) ret = string.Format(ret, FieldName);
			
			if (this.From.HasValue && this.To.HasValue)
				ret = "((" + FieldName + " >= '" + this.From.Value.ToString(Format) + "') AND (" + FieldName + " <= '" + this.To.Value.ToString(Format) + "'))";
			else if (this.From.HasValue)
				ret = "(" + FieldName + " >= '" + this.From.Value.ToString(Format) + "')";
			else if (this.To.HasValue)
				ret = "(" + FieldName + " <= '" + this.To.Value.ToString(Format) + "')";
			
			return ret;
		}

		/// <summary>
		/// Writes parameter names into the SQL text and adds a DateTime parameter to cmd for each
		/// bound that is set. A null range adds no parameters and returns only the OnNull text.
		/// </summary>
		public string ToSqlString(DbCommand cmd, string FieldName, string StartDateParam, string EndDateParam, bool IncludeTime = false, string OnNull = "({0} IS NULL)")
		{
			DbParameter param = null;
			
			// Names are given a leading "@" so the text and the parameter names match. An empty
			// name is left empty.
			if (StartDateParam != "" && StartDateParam.StartsWith("@") == false) { StartDateParam = "@" + StartDateParam; }
			if (EndDateParam   != "" && EndDateParam.StartsWith("@")   == false) { EndDateParam   = "@" + EndDateParam;   }

			string ret = OnNull;
			if (OnNull.Contains("{0}")) ret = string.Format(ret, FieldName);
			
			if (this.From.HasValue && this.To.HasValue)
			{
				ret = "((" + FieldName + " >= " + StartDateParam + ") AND (" + FieldName + " <= " + EndDateParam + "))";

				param				= cmd.CreateParameter();
				param.ParameterName	= StartDateParam;
				param.DbType		= System.Data.DbType.DateTime;
				param.Value			= this.From.Value;
				// Without IncludeTime the value is cut to midnight, so a To of 14:30 becomes 00:00
				// of that day for the <= test.
				if (IncludeTime == false) { param.Value = new DateTime(this.From.Value.Year, this.From.Value.Month, this.From.Value.Day); }
				cmd.Parameters.Add(param);

				param				= cmd.CreateParameter();
				param.ParameterName	= EndDateParam;
				param.DbType		= System.Data.DbType.DateTime;
				param.Value			= this.To.Value;
				if (IncludeTime == false) { param.Value = new DateTime(this.To.Value.Year, this.To.Value.Month, this.To.Value.Day); }
				cmd.Parameters.Add(param);
			}
			else if (this.From.HasValue)
			{
				ret = "(" + FieldName + " >= " + StartDateParam + ")";
				param				= cmd.CreateParameter();
				param.ParameterName	= StartDateParam;
				param.DbType		= System.Data.DbType.DateTime;
				param.Value			= this.From.Value;
				if (IncludeTime == false) { param.Value = new DateTime(this.From.Value.Year, this.From.Value.Month, this.From.Value.Day); }
				cmd.Parameters.Add(param);
			}
			else if (this.To.HasValue)
			{
				ret = "(" + FieldName + " <= " + EndDateParam + ")";
				param				= cmd.CreateParameter();
				param.ParameterName	= EndDateParam;
				param.DbType		= System.Data.DbType.DateTime;
				param.Value			= this.To.Value;
				if (IncludeTime == false) { param.Value = new DateTime(this.To.Value.Year, this.To.Value.Month, this.To.Value.Day); }
				cmd.Parameters.Add(param);
			}
			
			return ret;
		}
		
		/// <summary>
		/// Same conditions and "@" naming as the DbCommand overload. Here the parameters go into
		/// the WhereClause's own collection, and the condition is appended using Joiner.
		/// </summary>
		public void BuildFilter(BrareNex.Common.Data.WhereClause AppendTo, string FieldName,
								string StartDateParam, string EndDateParam,
		                        bool IncludeTime = false, string OnNull = "({0} IS NULL)", string Joiner = "AND")
		{
			if (StartDateParam != "" && StartDateParam.StartsWith("@") == false) { StartDateParam = "@" + StartDateParam; }
			if (EndDateParam   != "" && EndDateParam.StartsWith("@")   == false) { EndDateParam   = "@" + EndDateParam;   }

			string ret = OnNull;
			if (OnNull.Contains("{0}")) ret = string.Format(ret, FieldName);
			
			if (this.From.HasValue && this.To.HasValue)
			{
				ret = "((" + FieldName + " >= " + StartDateParam + ") AND (" + FieldName + " <= " + EndDateParam + "))";

				DateTime val = this.From.Value;
				if (IncludeTime == false) { val = val.DateOnly(); }
				AppendTo.Parameters.Add(StartDateParam, SqlDbType.DateTime, val, false);
				
				val = this.To.Value;
				if (IncludeTime == false) { val = val.DateOnly(); }
				AppendTo.Parameters.Add(EndDateParam, SqlDbType.DateTime, val, false);
			}
			else if (this.From.HasValue)
			{
				ret = "(" + FieldName + " >= " + StartDateParam + ")";
				DateTime val = this.From.Value;
				if (IncludeTime == false) { val = val.DateOnly(); }
				AppendTo.Parameters.Add(StartDateParam, SqlDbType.DateTime, val, false);
			}
			else if (this.To.HasValue)
			{
				ret = "(" + FieldName + " <= " + EndDateParam + ")";
				DateTime val = this.To.Value;
				if (IncludeTime == false) { val = val.DateOnly(); }
				AppendTo.Parameters.Add(EndDateParam, SqlDbType.DateTime, val, false);
			}
			
			AppendTo.Append(ret, Joiner, false);
		}

		/// <summary>
		/// Sort(true) orders the bounds and widens them with Time(0, 0, 0) and Time(23, 59, 59)
		/// before the optional DateOnly step. The result is passed to AddValue as a pair, and this
		/// instance is left unchanged.
		/// </summary>
		public void BuildFilter(WhereClauseBuilder.Field AppendTo, bool IncludeTime = true)
		{
			var ThisR = this.Sort(true);
			if (IncludeTime == false)
			{
				if (ThisR.From.HasValue) ThisR.From = ThisR.From.Value.DateOnly();
				if (ThisR.To.HasValue) ThisR.To = ThisR.To.Value.DateOnly();
			}
			
			AppendTo.AddValue(ThisR.From, ThisR.To);
		}
		
		/// <summary>
		/// Both bounds are inclusive and nothing is sorted, so a range whose From is later than its
		/// To contains no date. A range with both bounds null contains nothing.
		/// </summary>
		public bool Contains(DateTime Date)
		{
			if (From.HasValue && To.HasValue)
				return Date >= From.Value && Date <= To.Value;
			else if (From.HasValue)
				return Date >= From.Value;
			else if (To.HasValue)
				return Date <= To.Value;
			else
				return false;
		}
		
		/// <summary>
		/// Builds a new range, swapping the bounds when From is later than To. With MaxTimes the
		/// start moves to Time(0, 0, 0) and the end to Time(23, 59, 59).
		/// </summary>
		public DateRange Sort(bool MaxTimes = false)
		{
			DateRange ret = new DateRange();
			if (this.From.HasValue && this.To.HasValue)
			{
				if (this.From.Value <= this.To.Value)
					ret = new DateRange(this.From.Value, this.To.Value);
				else
					ret = new DateRange(this.To.Value, this.From.Value);
			}
			else if (this.From.HasValue)
				ret.From = this.From.Value;
			else if (this.To.HasValue)
				ret.To = this.To.Value;
			
			if (MaxTimes)
			{
				if (ret.From.HasValue) ret.From = ret.From.Value.Time(0, 0, 0);
				if (ret.To.HasValue) ret.To = ret.To.Value.Time(23, 59, 59);
			}
			
			return ret;
		}
		
		/// <summary>
		/// Returns 0 for a contained date, -1 for a date before the range and 1 for a date after
		/// it. With only From set, an uncontained date is before it (-1); with only To set, it is
		/// after it (1). A null range contains nothing and returns 1.
		/// </summary>
		public int CompareTo(DateTime other)
		{
			if (this.Contains(other))
				return 0;
			else if (this.From.HasValue && this.To.HasValue)
				if (other < this.From)
					return -1;
				else				
					return 1;
			else if (this.From.HasValue)
				return -1;
			else
				return 1;
		}
		
		public bool Equals(DateTime other) { return this.Contains(other); }

		/// <summary>
		/// Compares the two ranges as text down to the second, so ranges that differ by less than a
		/// second count as equal, and two null ranges are equal. A null other throws
		/// NullReferenceException.
		/// </summary>
		public bool Equals(DateRange other)
		{
			return this.ToString("yyyy-MM-dd HH:mm:ss", "-", "") == other.ToString("yyyy-MM-dd HH:mm:ss", "-", "");
		}

		public TimeSpan Difference(bool CountSaturdays = true, bool CountSundays = true, List<DateTime> ExcludedDates = null)
		{
			// A range with an open side has no length and gives TimeSpan.Zero.
			if (From.HasValue == false || To.HasValue == false) return TimeSpan.Zero;
			
			var Range = this.Sort();
			TimeSpan Diff = Range.To.Value.Subtract(Range.From.Value);
			// Spans under one day, or cases with nothing to exclude, return the raw difference
			// without walking the days.
			if (Diff.TotalDays < 1 || (CountSaturdays && CountSundays && (ExcludedDates == null || ExcludedDates.Count == 0))) return Diff;
			
			HashSet<string> ExcludedHash = new HashSet<string>();
			// A null ExcludedDates gives a count of zero. Keys are day strings, so the time of an
			// excluded entry is ignored and duplicates collapse.
			for (int i = 0; i < (ExcludedDates?.Count ?? 0); i++)
				ExcludedHash.Add(ExcludedDates[i].ToString("yyyy-MM-dd"));

			DateTime TestDate = Range.From.Value;
			// Counts whole elapsed days, then subtracts excluded days. Example: Friday
			// 09:00 to Monday 09:00 with weekends off gives 3 days minus 2, so 1 day.
			int DaysCount = Diff.Days;
			// Visits each day from the start time in steps of one day. The else-if chain removes a
			// day at most once, even when a listed date is also a skipped weekend day.
			while (TestDate <= Range.To.Value)
			{
				int RemoveCount = 0;
				if (TestDate.DayOfWeek == DayOfWeek.Sunday && CountSundays == false) RemoveCount = 1;
				else if (TestDate.DayOfWeek == DayOfWeek.Saturday && CountSaturdays == false) RemoveCount = 1;
				else if (ExcludedHash.Contains(TestDate.ToString("yyyy-MM-dd"))) RemoveCount = 1;

				if (RemoveCount > 0) DaysCount = DaysCount - RemoveCount;

				TestDate = TestDate.AddDays(1);
			}
			// Only the day part is reduced, while hours, minutes and seconds come from the raw
			// difference.
			return new TimeSpan(DaysCount, Diff.Hours, Diff.Minutes, Diff.Seconds);
		}
	}
}
