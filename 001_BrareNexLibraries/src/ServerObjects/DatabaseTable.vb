Namespace ServerObjects
''' <summary>
''' Class relates a datasource to a database fOR use within the SecurityInformation library.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class DatabaseTable
    Private _TableNo As Integer
    Private _fldPK As DataField
    Private _fldDesc As DataField

    Public ReadOnly Property TableNo As Integer
        Get
            Return _TableNo
        End Get
    End Property
    Public Property TableName As String = ""
    Public Property ViewName As String = ""
    Public Property ViewName2 As String = ""
    Public Property RequiredFilter As String = ""
    Public Property DefaultSort As String = ""
    Public Property DefaultFilter As String = ""
    Public ReadOnly Property fldPK As DataField
        Get
            Return _fldPK
        End Get
    End Property
    Public ReadOnly Property fldDescription As DataField
        Get
            Return _fldDesc
        End Get
    End Property
    Public Property GetItemSQL As String = ""
    Public Property Tag As Object = Nothing
    Public Property RequiredSelectFields As List(Of String) = New List(Of String)
    Public Property DefaultToStringIndex As Short = -1

    Public Sub New(ByVal Nr As Integer, ByVal tblName As String, Optional ByVal vwName As String = "", Optional ByVal vwName2 As String = "", Optional ByVal ReqFilter As String = "")
        _TableNo = Nr
        TableName = tblName
        ViewName = vwName
        ViewName2 = vwName2
        RequiredFilter = ReqFilter
        _fldPK = New DataField("ID", SqlDbType.Int)
        _fldDesc = New DataField("Description", SqlDbType.VarChar)
    End Sub

    Public Overrides Function ToString() As String
        Return Me.ToString(-1)
    End Function
    ''' <summary>Datasource can represent successive views of the same information. The highest numbered view available will be returned. If GetFrom is beyond
    ''' the number of views, the lowest numbered view will be used.</summary>
    Public Overloads Function ToString(ByVal GetFrom As Short) As String
        If GetFrom < 0 Then
            If DefaultToStringIndex < 0 Then
                Return ToNumericValue(ViewName <> "", ViewName, TableName)
            Else
                'Recursively call ToString
                Dim Value As String = ToString(DefaultToStringIndex)
                If Value <> "" Then
                    Return Value
                End If
            End If
        End If
        If GetFrom = 2 AndAlso _ViewName2 <> "" Then Return _ViewName2
        If GetFrom >= 1 AndAlso _ViewName <> "" Then Return _ViewName
        Return _TableName
    End Function
    ''' <summary>Functions returns the SQL used by this datasource when returning a specific record based on the primary key.</summary>
    Public Function GetItemSQL_Default() As String
        Dim SQL As String = FormatStr("SELECT * FROM {0} WHERE ({1} = @ID)", CType(ToString, String), fldPK.FieldName)
        Return SQL
    End Function
End Class
End Namespace
