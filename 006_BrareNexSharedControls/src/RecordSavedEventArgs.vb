' Exposes the shared record-saved event arguments from this library, passing the record ID,
' new-record flag, optional row and tag straight to the base.
Imports BrareNex.Common.Events
<Serializable()> _
Public Class RecordSavedEventArgs
    Inherits BrareNex.Common.Events.RecordSavedEventArgs

    Sub New()
        MyBase.New()
    End Sub
    Sub New(ByVal m_ID As Integer, ByVal m_IsNew As Boolean)
        MyBase.New(m_ID, m_IsNew, Nothing, Nothing)
    End Sub
    Sub New(ByVal m_ID As Integer, ByVal m_IsNew As Boolean, ByVal Row As DataRow, Optional ByVal mTag As Object = Nothing)
        MyBase.New(m_ID, m_IsNew, Row, mTag)
    End Sub
End Class
