Namespace Global.BrareNex.Libraries.Caching

    ''' <summary>
    ''' The keys of the client's cached lookup tables with the time each was refreshed (what
    ''' Cache.CacheSummary lists), sent to the server so it returns only stale tables.
    ''' </summary>
    <Serializable()>
    Public Class CacheSummary
        Inherits List(Of BrareNex.Common.Object(Of DateTime))

        Public Sub New()
        End Sub
        Public Sub New(ByVal Items As IEnumerable(Of BrareNex.Common.Object(Of DateTime)))
            MyBase.New(Items)
        End Sub
    End Class

End Namespace
