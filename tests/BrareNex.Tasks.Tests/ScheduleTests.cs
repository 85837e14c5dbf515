/*
 * Checks Schedule.DueForExecution for each interval kind against the live clock, checks month-end
 * and leap-day starts in a child process whose clock is set by faketime, and checks the ToString
 * texts. Due builds a fresh Schedule for every case, so no case shares state with another. DueAt
 * writes the schedule initializers into one C# script, runs it with Mono's csharp shell against
 * the built BrareNex.Tasks.dll, and returns one True or False line per schedule, in order.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using Xunit;

namespace BrareNex.Tasks.Tests
{
    public class ScheduleTests
    {
        /// <summary>
        /// A null last run means the schedule has never executed.
        /// </summary>
        static bool Due(IntervalEnum interval, DateTime start, DateTime? last = null)
            => new Schedule() { Interval = interval, dtmStartOn = start, dtmLastExecuted = last }.DueForExecution();

        [Fact]
        public void EachIntervalKindIsDueOnlyWhenItsTimeHasPassed()
        {
            // The clock is read once, and yesterday is exactly 24 hours back, so it always lies
            // before today's midnight start.
            DateTime now = DateTime.Now, today = DateTime.Today, yesterday = now.AddDays(-1);

            Assert.False(Due(IntervalEnum.Never, today, yesterday));

            Assert.True(Due(IntervalEnum.Daily, today, yesterday));
            Assert.False(Due(IntervalEnum.Daily, today, now));           // already ran after today's time
            // Runs only when ten minutes ahead is still today's date; at 23:55, for example, the
            // start would move to the next day and the case is skipped.
            if (now.AddMinutes(10).Date == today) Assert.False(Due(IntervalEnum.Daily, now.AddMinutes(10), yesterday));

            // Only today's weekday is due, Sunday included.
            foreach (DayOfWeek day in Enum.GetValues(typeof(DayOfWeek)))
            {
                // Enum.Parse needs an IntervalEnum member named exactly as each DayOfWeek, Sunday
                // through Saturday, or it throws.
                var interval = (IntervalEnum)Enum.Parse(typeof(IntervalEnum), day.ToString());
                Assert.Equal(day == today.DayOfWeek, Due(interval, today, yesterday));
            }

            // The start is in January of an earlier year with today's day number, so only the day
            // of month can make it due.
            Assert.True(Due(IntervalEnum.Monthly, new DateTime(2020, 1, today.Day), yesterday));
            Assert.False(Due(IntervalEnum.Monthly, new DateTime(2020, 1, today.Day), now));
            // Another day of the month: the 2nd when today is the 1st, otherwise the 1st.
            Assert.False(Due(IntervalEnum.Monthly, new DateTime(2020, 1, today.Day == 1 ? 2 : 1), yesterday));

            Assert.True(Due(IntervalEnum.Annually, new DateTime(2020, today.Month, today.Day), yesterday));
            Assert.False(Due(IntervalEnum.Annually, new DateTime(2020, today.Month, today.Day), now));
            Assert.False(Due(IntervalEnum.Annually, new DateTime(2020, today.Month == 12 ? 11 : 12, 1), yesterday));

            // A minute or an hour of margin on either side of each period keeps these checks
            // stable against the time spent between reading the clock and the call.
            Assert.True(Due(IntervalEnum.Hourly_01, today, now.AddMinutes(-61)));
            Assert.False(Due(IntervalEnum.Hourly_01, today, now.AddMinutes(-59)));
            Assert.True(Due(IntervalEnum.Hourly_06, today, now.AddHours(-7)));
            Assert.False(Due(IntervalEnum.Hourly_06, today, now.AddHours(-5)));

            Assert.True(Due(IntervalEnum.Minutes_05, today, now.AddMinutes(-6)));
            Assert.False(Due(IntervalEnum.Minutes_05, today, now.AddMinutes(-4)));
            Assert.True(Due(IntervalEnum.Minutes_30, today, now.AddMinutes(-31)));
            Assert.False(Due(IntervalEnum.Minutes_30, today, now.AddMinutes(-29)));
        }

        /// <summary>DueForExecution of each schedule (its initializer) with the clock at the given time: a child Mono
        /// (its C# shell) under Debian's faketime, one line a schedule.</summary>
        static string[] DueAt(string clock, params string[] schedules)
        {
            // A GUID file name keeps parallel runs from sharing a script; dir is the test output
            // folder that holds the assembly.
            string dir = AppDomain.CurrentDomain.BaseDirectory, script = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".cs");
            // Each schedule string is pasted inside an object initializer, so it must be valid C#
            // property assignments.
            File.WriteAllText(script, "using BrareNex.Tasks;\n"
                + string.Concat(schedules.Select(s => $"Console.WriteLine(new Schedule {{ {s} }}.DueForExecution());\n")));
            // faketime takes the quoted clock as its first argument and starts csharp with the
            // assembly referenced by -r.
            var psi = new ProcessStartInfo("faketime", $"\"{clock}\" csharp -r:\"{Path.Combine(dir, "BrareNex.Tasks.dll")}\" \"{script}\"")
                { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true };
            psi.EnvironmentVariables["MONO_PATH"] = dir;
            using (var p = Process.Start(psi))
            {
                // Error text is appended, so a compile or runtime failure shows up as extra lines
                // and breaks the array comparison.
                string output = p.StandardOutput.ReadToEnd() + p.StandardError.ReadToEnd();
                p.WaitForExit();
                File.Delete(script);
                // Trim drops the final newline, so the split yields no empty last entry.
                return output.Trim().Split('\n');
            }
        }

        [Fact]
        public void StartDaysPastTheMonthsEndFallOnItsLastDay()
        {
            // Starts on the 31st at 08:00 and last ran on the 31st of the month before February.
            const string monthly31 = "Interval = IntervalEnum.Monthly, dtmStartOn = new DateTime(2024, 1, 31, 8, 0, 0), dtmLastExecuted = new DateTime(2027, 1, 31, 9, 0, 0)";
            const string yearlyLeapDay = "Interval = IntervalEnum.Annually, dtmStartOn = new DateTime(2024, 2, 29, 8, 0, 0), dtmLastExecuted = new DateTime(2026, 2, 28, 9, 0, 0)";

            // February 2027 has 28 days: both fall on the 28th, not before.
            Assert.Equal(new[] { "False", "False" }, DueAt("2027-02-27 12:00:00", monthly31, yearlyLeapDay));
            // Noon on the 28th is past the 08:00 start, so both are due on February's last day.
            Assert.Equal(new[] { "True", "True" }, DueAt("2027-02-28 12:00:00", monthly31, yearlyLeapDay));
            // A 30-day month, after the list ran on 31 March.
            Assert.Equal(new[] { "True" }, DueAt("2027-04-30 12:00:00", monthly31.Replace("2027, 1, 31", "2027, 3, 31")));
        }

        [Fact]
        public void ToStringDescribesTheInterval()
        {
            string Text(IntervalEnum i, DateTime start) => new Schedule() { Interval = i, dtmStartOn = start }.ToString();
            var dec15 = new DateTime(2024, 12, 15, 0, 1, 0);

            Assert.Equal("Not Scheduled", Text(IntervalEnum.Never, dec15));
            Assert.Equal("Every 01 hours", Text(IntervalEnum.Hourly_01, dec15));
            Assert.Equal("Every 30 minutes", Text(IntervalEnum.Minutes_30, dec15));
            Assert.Equal("Monthly on 15th @ 00:01", Text(IntervalEnum.Monthly, dec15));
            // Ordinal suffixes: 1 takes st, 22 takes nd, and 13 takes th rather than rd.
            Assert.Equal("Monthly on 1st @ 00:01", Text(IntervalEnum.Monthly, new DateTime(2024, 12, 1, 0, 1, 0)));
            Assert.Equal("Monthly on 22nd @ 00:01", Text(IntervalEnum.Monthly, new DateTime(2024, 12, 22, 0, 1, 0)));
            Assert.Equal("Monthly on 13th @ 00:01", Text(IntervalEnum.Monthly, new DateTime(2024, 12, 13, 0, 1, 0)));
            // The day comes before the abbreviated month name, and the year is left out.
            Assert.Equal("Yearly on 15 Dec @ 00:01", Text(IntervalEnum.Annually, dec15));
            Assert.Equal("Tuesday @ 00:01", Text(IntervalEnum.Tuesday, dec15));
            Assert.Equal("Daily @ 00:01", Text(IntervalEnum.Daily, dec15));
        }
    }
}
