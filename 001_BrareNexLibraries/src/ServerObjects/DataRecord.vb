' Maps a set of DataField values to one SQL Server row and saves it. The constructors choose the
' table, primary key, and whether the record counts as new, or alternatively name a stored
' procedure to call with every field as a parameter. BuildSQL turns the fields' Updatable settings
' into a parameterised UPDATE, INSERT or EXEC command. UpdateDatabase can first assign a MAX+1 key
' and then runs that command, returning the first value it produces.
Imports System.Xml.Serialization

Namespace ServerObjects


#Region "Data Relationship Objects"
    <Serializable()> _
    Public Class DataRecord
        Inherits DataFields


        Private _PK As DataField
        Public Sub New()
            _PK = New DataField("ID", SqlDbType.Int, "ID", False, DataField.FieldUpdatableEnum.ReadOnly)
        End Sub

        ''' <summary>
        ''' A new record is detected from the key value: Nothing or DBNull, a negative number (the
        ''' default is -1), or blank text.
        ''' </summary>
        Public Sub New(ByVal mTableName As String, ByVal PK_Fieldname As String, Optional ByVal PK_Value As Object = -1, _
                       Optional ByVal PK_DataType As SqlDbType = SqlDbType.Int, _
                       Optional ByVal PK_Updatable As DataField.FieldUpdatableEnum = DataField.FieldUpdatableEnum.ReadOnly)
            Me.New()
            _TableName = mTableName
            PK.FieldName = PK_Fieldname
            PK.DataType = PK_DataType
            PK.Value = PK_Value
            PK.Updatable = PK_Updatable
            If PK.Value Is Nothing OrElse IsDBNull(PK.Value) Then
                IsNew = True
            ElseIf PK.IsDataTypeNumeric Then
                IsNew = CInt(PK.Value) < 0
            Else
                IsNew = PK.ToString.Trim = ""
            End If
            ' Client-side key generation applies only to numeric keys that can be written on
            ' insert.
            GeneratePK = PK.IsDataTypeNumeric AndAlso PK.Updatable = DataField.FieldUpdatableEnum.InsertOnly
        End Sub
        ''' <summary>
        ''' TableName holds the procedure name here, and the key is read-only so that it is never
        ''' treated as generated.
        ''' </summary>
        Public Sub New(ByVal ProcName As String)
            Me.New()
            TableName = ProcName
            IsStoredProc = True
            GeneratePK = False
            PK.Updatable = DataField.FieldUpdatableEnum.ReadOnly
        End Sub
        Public Sub New(ByVal dt As DatabaseTable, Optional ByVal PK_Value As Object = -1, _
                       Optional ByVal PK_Updatable As DataField.FieldUpdatableEnum = DataField.FieldUpdatableEnum.ReadOnly)
            Me.New(dt.TableName, dt.fldPK.FieldName, PK_Value, dt.fldPK.DataType, PK_Updatable)
        End Sub

        Public Property IsNew() As Boolean = True
        Public ReadOnly Property PK() As DataField
            Get
                Return _PK
            End Get
        End Property
        Public Property TableName() As String = ""
        Public Property GeneratePK() As Boolean = False
        'When GeneratePK=TRUE, if New ID is less than MinimumGeneratedPK, it becomes MinimumGeneratedPK
        Public Property MinimumGeneratedPK() As Integer = 1
        'Use the TableName field as the name of the procedure to execute
        Public Property IsStoredProc() As Boolean = False
        Public Property ReturnNewID() As Boolean = True

        ''' <summary>
        ''' The parameter shadows the ReturnNewID property. UpdateDatabase passes the property in.
        ''' </summary>
        Public Function BuildSQL(Optional ByVal ReturnNewID As Boolean = True) As System.Data.SqlClient.SqlCommand
            Dim myCmd As New System.Data.SqlClient.SqlCommand
            Dim fldNamesUpdate As String = ""
            Dim fldNamesIns As String = ""
            Dim valParams As String = ""

            If IsStoredProc Then
                myCmd.CommandText = "EXEC " & TableName & " "
                For i As Int32 = 0 To Count - 1
                    If i > 0 Then
                        myCmd.CommandText &= ", "
                    End If
                    ' Any "@" in the field name is stripped and then added once, so names given
                    ' with or without it produce the same parameter. Every field is passed,
                    ' whatever its Updatable setting.
                    myCmd.CommandText &= "@" & Me(i).FieldName.Replace("@", "").Trim

                    With myCmd.Parameters.Add("@" & Me(i).FieldName.Replace("@", ""), Me(i).DataType)
                        .Value = Me(i).Value
                    End With
                Next
                Return myCmd
            End If

            For i As Int32 = 0 To Me.Count - 1
                If Me(i).Updatable = DataField.FieldUpdatableEnum.ReadOnly Then
                    Continue For
                End If

                ' Fields with Updatable value 0 are written on both insert and update, and
                ' InsertOnly fields only on insert. For example, on a new record a Name field (0)
                ' and a Code field (InsertOnly) give "INSERT INTO T (Name, Code) VALUES (@Name,
                ' @Code)".
                If Me(i).Updatable = 0 OrElse (IsNew AndAlso Me(i).Updatable = DataField.FieldUpdatableEnum.InsertOnly) Then

                    ' The three lists always grow together, so checking one of them is enough to
                    ' place the separators.
                    If fldNamesUpdate <> "" Then
                        fldNamesUpdate &= ", "
                        fldNamesIns &= ", "
                        valParams &= ", "
                    End If
                    fldNamesUpdate &= String.Format("{0} = @{0}", Me(i).FieldName.Replace("@", ""))
                    fldNamesIns &= Me(i).FieldName.Replace("@", "")
                    valParams &= "@" & Me(i).FieldName.Replace("@", "")

                    With myCmd.Parameters.Add("@" & Me(i).FieldName.Replace("@", ""), Me(i).DataType)
                        .Value = Me(i).Value
                    End With
                End If
            Next

            'Add Primary Field to Parameters
            Dim sSELECT As String = ""
            ' An identity key is read back with SCOPE_IDENTITY; otherwise the command echoes the
            ' key parameter it was given.
            If ReturnNewID Then
                If IsNew AndAlso PK.Updatable = DataField.FieldUpdatableEnum.ReadOnly Then
                    'Primary key generated in database
                    sSELECT = ";SELECT SCOPE_IDENTITY()"
                Else
                    sSELECT = ";SELECT @" & PK.FieldName.Replace("@", "")
                End If

            End If

            If Not IsNew Then
                myCmd.CommandText = String.Format("UPDATE {0} SET {1} WHERE ({2} = @{2})" & sSELECT, TableName, fldNamesUpdate, PK.FieldName.Replace("@", ""))
            Else
                If PK.Updatable <> DataField.FieldUpdatableEnum.ReadOnly Then
                    'Primary key is not generated in database
                    myCmd.CommandText = String.Format("INSERT INTO {0} ({1}, {3}) VALUES ({2}, @{3})" & sSELECT, _
                                                      TableName, _
                                                      fldNamesIns, _
                                                      valParams, _
                                                      PK.FieldName.Replace("@", ""))
                Else
                    'Primary key generated in database
                    myCmd.CommandText = String.Format("INSERT INTO {0} ({1}) VALUES ({2})" & sSELECT, _
                                                      TableName, _
                                                      fldNamesIns, _
                                                      valParams)
                End If
            End If
            ' The key parameter is needed for the WHERE clause of an UPDATE and for inserts that
            ' supply the key. Database-generated keys are never sent.
            If Not IsNew OrElse PK.Updatable <> DataField.FieldUpdatableEnum.ReadOnly Then
                With myCmd.Parameters.Add("@" & PK.FieldName.Replace("@", ""), PK.DataType)
                    .Value = PK.Value
                End With
            End If

            Return myCmd
        End Function
        Public Function UpdateDatabase(ByVal cn As System.Data.SqlClient.SqlConnection, Optional ByVal trans As System.Data.SqlClient.SqlTransaction = Nothing)
            Dim cmd As SqlClient.SqlCommand
            Try
                ' The MAX query runs on the same connection and transaction as the write. An empty
                ' table gives DBNull and so starts at 1.
                If IsNew AndAlso PK.IsDataTypeNumeric AndAlso PK.Updatable <= 1 AndAlso GeneratePK Then
                    cmd = New SqlClient.SqlCommand(String.Format("SELECT MAX({0}) + 1 AS NewID FROM {1}", PK.FieldName, TableName), cn, trans)
                    Dim newID = cmd.ExecuteScalar
                    If IsDBNull(newID) Then
                        newID = 1
                    End If
                    PK.Value = CInt(newID)
                    ' For example, a table whose highest ID is 7 yields 8, but with
                    ' MinimumGeneratedPK set to 1000 the record gets 1000.
                    If PK.Value < MinimumGeneratedPK Then
                        PK.Value = MinimumGeneratedPK
                    End If
                End If

                cmd = Me.BuildSQL(Me.ReturnNewID)
                cmd.Connection = cn
                cmd.Transaction = trans
                ' This returns the result of the trailing SELECT, which is the new or existing
                ' key. When ReturnNewID is False the command has no SELECT, so ExecuteScalar
                ' returns Nothing.
                Return cmd.ExecuteScalar
            Catch ex As Exception
                Throw ex
            Finally
                cmd = Nothing
            End Try
        End Function
    End Class
#End Region

End Namespace
