''' <summary>
''' When a ScheduledTask runs. The weekdays equal System.DayOfWeek; values up to 10 run at RunAt on
''' their days, Monthly and Custom lie between 10 and 30, and from 30 on the name gives the repeat
''' interval (Every_N_Minutes / Every_N_Hours).
''' </summary>
Public Enum ScheduleIntervalEnum
    Sunday = 0
    Monday = 1
    Tuesday = 2
    Wednesday = 3
    Thursday = 4
    Friday = 5
    Saturday = 6
    Daily = 7
    NotScheduled = 10
    Monthly = 20
    Custom = 21
    Every_10_Minutes = 30
    Every_20_Minutes = 31
    Every_30_Minutes = 32
    Every_60_Minutes = 33
    Every_2_Hours = 34
    Every_4_Hours = 35
    Every_8_Hours = 36
    Every_12_Hours = 37
End Enum
