Namespace Global.BrareNex.Common.Events

    ''' <summary>
    ''' Tells listeners that one record was saved: its ID, whether it was new, and the saved row.
    ''' </summary>
    <Serializable()>
    Public Class RecordSavedEventArgs
        Inherits EventArgs

        Public Property ID As Integer
        Public Property IsNew As Boolean
        Public Property Row As DataRow
        Public Property Tag As Object

        Public Sub New()
        End Sub
        Public Sub New(ByVal m_ID As Integer, ByVal m_IsNew As Boolean, ByVal mRow As DataRow, ByVal mTag As Object)
            ID = m_ID
            IsNew = m_IsNew
            Row = mRow
            Tag = mTag
        End Sub
    End Class

    ''' <summary>
    ''' Tells listeners that several records were saved: their IDs and, when given, the saved table.
    ''' </summary>
    <Serializable()>
    Public Class RecordsSavedEventArgs
        Inherits EventArgs

        Public Property IDs As Integer() = New Integer() {}
        Public Property Table As DataTable
        Public Property Tag As Object

        Public Sub New()
        End Sub
        Public Sub New(ByVal ItemIDs As Integer())
            IDs = ItemIDs
        End Sub
        Public Sub New(ByVal ItemIDs As Integer(), ByVal Tbl As DataTable, ByVal mTag As Object)
            IDs = ItemIDs
            Table = Tbl
            Tag = mTag
        End Sub
    End Class

End Namespace
