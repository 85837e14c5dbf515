namespace BrareNex.Tasks
{
    /// <summary>
    /// How often a task list runs. Stored as Int16. The weekdays sit between Daily and Sunday, and
    /// the Hourly_ / Minutes_ names carry their count after the underscore.
    /// </summary>
    public enum IntervalEnum : short
    {
        Daily = 0,
        Monday = 1,
        Tuesday = 2,
        Wednesday = 3,
        Thursday = 4,
        Friday = 5,
        Saturday = 6,
        Sunday = 7,
        Monthly = 8,
        Annually = 9,
        Hourly_01 = 10,
        Hourly_02 = 11,
        Hourly_03 = 12,
        Hourly_04 = 13,
        Hourly_06 = 14,
        Minutes_05 = 15,
        Minutes_10 = 16,
        Minutes_15 = 17,
        Minutes_20 = 18,
        Minutes_30 = 19,
        Never = 20
    }
}
