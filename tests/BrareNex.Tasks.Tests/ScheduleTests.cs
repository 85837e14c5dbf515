using System;
using Xunit;

namespace BrareNex.Tasks.Tests
{
    public class ScheduleTests
    {
        static bool Due(IntervalEnum interval, DateTime start, DateTime? last = null)
            => new Schedule() { Interval = interval, dtmStartOn = start, dtmLastExecuted = last }.DueForExecution();

        [Fact]
        public void EachIntervalKindIsDueOnlyWhenItsTimeHasPassed()
        {
            DateTime now = DateTime.Now, today = DateTime.Today, yesterday = now.AddDays(-1);

            Assert.False(Due(IntervalEnum.Never, today, yesterday));

            Assert.True(Due(IntervalEnum.Daily, today, yesterday));
            Assert.False(Due(IntervalEnum.Daily, today, now));           // already ran after today's time
            if (now.AddMinutes(10).Date == today) Assert.False(Due(IntervalEnum.Daily, now.AddMinutes(10), yesterday));

            // Only today's weekday is due, Sunday included.
            foreach (DayOfWeek day in Enum.GetValues(typeof(DayOfWeek)))
            {
                var interval = (IntervalEnum)Enum.Parse(typeof(IntervalEnum), day.ToString());
                Assert.Equal(day == today.DayOfWeek, Due(interval, today, yesterday));
            }

            Assert.True(Due(IntervalEnum.Monthly, new DateTime(2020, 1, today.Day), yesterday));
            Assert.False(Due(IntervalEnum.Monthly, new DateTime(2020, 1, today.Day), now));
            Assert.False(Due(IntervalEnum.Monthly, new DateTime(2020, 1, today.Day == 1 ? 2 : 1), yesterday));

            Assert.True(Due(IntervalEnum.Annually, new DateTime(2020, today.Month, today.Day), yesterday));
            Assert.False(Due(IntervalEnum.Annually, new DateTime(2020, today.Month, today.Day), now));
            Assert.False(Due(IntervalEnum.Annually, new DateTime(2020, today.Month == 12 ? 11 : 12, 1), yesterday));

            Assert.True(Due(IntervalEnum.Hourly_01, today, now.AddMinutes(-61)));
            Assert.False(Due(IntervalEnum.Hourly_01, today, now.AddMinutes(-59)));
            Assert.True(Due(IntervalEnum.Hourly_06, today, now.AddHours(-7)));
            Assert.False(Due(IntervalEnum.Hourly_06, today, now.AddHours(-5)));

            Assert.True(Due(IntervalEnum.Minutes_05, today, now.AddMinutes(-6)));
            Assert.False(Due(IntervalEnum.Minutes_05, today, now.AddMinutes(-4)));
            Assert.True(Due(IntervalEnum.Minutes_30, today, now.AddMinutes(-31)));
            Assert.False(Due(IntervalEnum.Minutes_30, today, now.AddMinutes(-29)));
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
            Assert.Equal("Monthly on 1st @ 00:01", Text(IntervalEnum.Monthly, new DateTime(2024, 12, 1, 0, 1, 0)));
            Assert.Equal("Monthly on 22nd @ 00:01", Text(IntervalEnum.Monthly, new DateTime(2024, 12, 22, 0, 1, 0)));
            Assert.Equal("Monthly on 13th @ 00:01", Text(IntervalEnum.Monthly, new DateTime(2024, 12, 13, 0, 1, 0)));
            Assert.Equal("Yearly on 15 Dec @ 00:01", Text(IntervalEnum.Annually, dec15));
            Assert.Equal("Tuesday @ 00:01", Text(IntervalEnum.Tuesday, dec15));
            Assert.Equal("Daily @ 00:01", Text(IntervalEnum.Daily, dec15));
        }
    }
}
