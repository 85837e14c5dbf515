/*
 * Decides whether a tasklist is due to run and describes its schedule as text. DueForExecution
 * builds a target time from the interval, the start time and the last run, and reports due once
 * the clock passes that target while the last run is still before it. TaskList stamps
 * dtmLastExecuted after each run, which moves the next target forward.
 */
using BrareNex.Common.Extensions;
using System;
using System.Diagnostics;

namespace BrareNex.Tasks
{
	[Serializable()]
	public class Schedule
	{
		public IntervalEnum Interval { get; set; } = IntervalEnum.Never;
		public DateTime dtmStartOn { get; set; } = DateTime.Today;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime? d = null;

		/// <summary>
		/// Null means never run; DueForExecution then treats the last run as today at midnight.
		/// </summary>
		public DateTime? dtmLastExecuted
		{
			get { return d; }
			set { d = value; }
		}

		public bool DueForExecution()
		{
			if (Interval == IntervalEnum.Never) return false;
			DateTime le = dtmLastExecuted != null ? (DateTime)dtmLastExecuted : DateTime.Today;
			DateTime now = DateTime.Now;
			DateTime dt = new DateTime(now.Year, now.Month, now.Day, dtmStartOn.Hour, dtmStartOn.Minute, 0);
			// Daily and weekday intervals keep the target at today's start hour and minute. A
			// weekday interval also needs its enum value modulo 7 to equal today's DayOfWeek
			// number, so a value of 7 would match Sunday (0).
			if (Interval <= IntervalEnum.Sunday)
			{
				if (Interval != IntervalEnum.Daily && ((int)now.DayOfWeek != (short)Interval % 7)) return false;
			}
			else if (Interval == IntervalEnum.Monthly)
			{
				// The day is clamped to the month's length, so a start day of 31 gives the 28th in
				// a non-leap February.
				dt = new DateTime(now.Year, now.Month, Math.Min(dtmStartOn.Day, DateTime.DaysInMonth(now.Year, now.Month)), dtmStartOn.Hour, dtmStartOn.Minute, 0);
			}
			else if (Interval == IntervalEnum.Annually)
			{
				dt = new DateTime(now.Year, dtmStartOn.Month, Math.Min(dtmStartOn.Day, DateTime.DaysInMonth(now.Year, dtmStartOn.Month)), dtmStartOn.Hour, dtmStartOn.Minute, 0);
			} else if (Interval >= IntervalEnum.Hourly_01 && Interval <= IntervalEnum.Hourly_06)
			{
				// Hourly and minute intervals count from the last run. For Hourly_06 the name
				// leaves "06", so a run at 08:00 becomes due after 14:00.
				dt = le.AddHours(dbx.ToInt16(Interval.ToString().Replace("Hourly_", "")));
			} else if (Interval >= IntervalEnum.Minutes_05 && Interval <= IntervalEnum.Minutes_30)
			{
				dt = le.AddMinutes(dbx.ToInt16(Interval.ToString().Replace("Minutes_", "")));
			}

			// Example, daily at 02:00: last run yesterday at 02:01 and now 02:05 gives due. Once
			// the last run becomes today 02:05 it is past the target until tomorrow.
			return (le < dt && now > dt);
		}

		private string DayTh(int DayOfMonth)
		{
			string t = "th";

			// 11, 12 and 13 take "th" before the last-digit tests, so 12 gives "12th" and 22 gives
			// "22nd".
			if (DayOfMonth % 100 >= 11 && DayOfMonth % 100 <= 13) t = "th";
			else if (DayOfMonth.ToString().EndsWith("1")) t = "st";
			else if (DayOfMonth.ToString().EndsWith("2")) t = "nd";
			else if (DayOfMonth.ToString().EndsWith("3")) t = "rd";
			return $"{DayOfMonth}{t}";
		}

		public override string ToString()
		{
			if (Interval == IntervalEnum.Never) return "Not Scheduled";
			else if (Interval.ToString().StartsWith("Hourly_")) return "Every " + Interval.ToString().Replace("Hourly_","") + " hours";
			else if (Interval.ToString().StartsWith("Minutes_")) return "Every " + Interval.ToString().Replace("Minutes_", "") + " minutes";
			else if (Interval == IntervalEnum.Monthly) return $"Monthly on {DayTh(dtmStartOn.Day)} @ {dtmStartOn.ToString("HH:mm")}";
			else if (Interval == IntervalEnum.Annually) return $"Yearly on {dtmStartOn.ToString("d MMM @ HH:mm")}";
			return $"{Interval.ToString()} @ {dtmStartOn.ToString("HH:mm")}";
		}
	}
}
