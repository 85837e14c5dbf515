' Exposes the shared records-saved event arguments from this library, forwarding the saved item
' IDs, optional table and tag unchanged to the base.
Imports BrareNex.Common.Events
<Serializable()> _
Public Class RecordsSavedEventArgs
    Inherits BrareNex.Common.Events.RecordsSavedEventArgs

    Sub New()
        MyBase.New()
    End Sub
    Sub New(ByVal ItemIDs As Integer())
        MyBase.New(ItemIDs)
    End Sub
    Sub New(ByVal ItemIDs As Integer(), ByVal Tbl As DataTable, Optional ByVal mTag As Object = Nothing)
        MyBase.New(ItemIDs, Tbl, mTag)
    End Sub

End Class
