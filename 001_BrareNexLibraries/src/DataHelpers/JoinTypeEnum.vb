Namespace DataHelpers
    ''' <summary>
    ''' How a source joins the ones before it. The name, with "_" as a space, is the SQL keyword.
    ''' </summary>
    Public Enum JoinTypeEnum
        None = 0
        INNER_JOIN
        LEFT_OUTER_JOIN
        RIGHT_OUTER_JOIN
        FULL_OUTER_JOIN
        CROSS_JOIN
    End Enum

    ''' <summary>
    ''' The word written before a join condition after the first.
    ''' </summary>
    Public Enum JoinPrefixEnum
        None = 0
        [AND]
        [OR]
    End Enum
End Namespace
