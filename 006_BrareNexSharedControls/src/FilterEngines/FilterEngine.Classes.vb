' Defines one selectable filter entry and a list of such entries that can be searched by value.
' Each FilterEngineFieldValue carries display state (text, colour, bold, visibility), selection
' and access flags, and a Value that starts as DBNull.Value. ToString returns Text, so list
' controls show it. FilterEngineFieldValueCollection extends List(Of FilterEngineFieldValue),
' finds entries by Value through CompareObject, and sends every convenience Add through the
' single-item Add, which returns the entry.
Namespace FilterEngines

    <Serializable()> _
    Public Class FilterEngineFieldValue

        Public Overridable Property Checked As Boolean = True
        Public Overridable Property CheckedByDefault As Boolean = True
        Public Overridable Property Enabled As Boolean = True
        Public Overridable Property FontBold As Boolean = False
        Public Overridable Property HasAccess As Boolean = True
        Public Overridable Property Text As String = ""
        Public Overridable Property ForeColor As Color = Color.Empty
        ''' <summary>
        ''' An entry built without a value holds DBNull.Value, not Nothing, and that is what the
        ''' value lookups compare against.
        ''' </summary>
        Public Overridable Property Value As Object = DBNull.Value
        Public Overridable Property Visible As Boolean = True

        ''' <summary>
        ''' Base entries have no extension and return Nothing, so callers must check the result
        ''' before using it.
        ''' </summary>
        Public Overridable Function Ext() As FilterEngine.FilterEngineFieldValueExt
            Return Nothing
        End Function

        Public Overrides Function ToString() As String
            Return Me.Text
        End Function
    End Class

    <Serializable()> _
    Public Class FilterEngineFieldValueCollection
        Inherits List(Of FilterEngineFieldValue)
#Region "Item By Value"
        ''' <summary>
        ''' Called by name; an index goes to the inherited Item, which stays the default property.
        ''' Returns the first match, or Nothing if none matches.
        ''' </summary>
        Public ReadOnly Property ItemByValue(ItemValue As Object) As FilterEngineFieldValue
            Get
                ' The scan runs in list order, so when values repeat the earliest entry wins. An
                ' empty list yields Nothing.
                For i As Integer = 0 To Me.Count - 1
                    If CompareObject(ItemValue, Me(i).Value) Then
                        Return Me(i)
                    End If
                Next
                Return Nothing
            End Get
        End Property

        Public Function ContainsValue(ItemValue As Object) As Boolean
            For i As Integer = 0 To Me.Count - 1
                If CompareObject(ItemValue, Me(i).Value) Then
                    Return True
                End If
            Next
            Return False
        End Function
#End Region


        Public Overridable Overloads Function Add(item As FilterEngineFieldValue) As FilterEngineFieldValue
            MyBase.Add(item)
            Return item
        End Function

        Public Overridable Overloads Function Add(Text As String, Value As Object) As FilterEngineFieldValue
            Dim item As New FilterEngineFieldValue With {.Checked = True, .Text = Text, .Value = Value}
            ' Goes through the overridable single-item Add, so a derived class that overrides it
            ' also sees this addition.
            Return Add(item)
        End Function

        Public Overridable Overloads Function Add(Text As String, Value As Object, CheckedByDefault As Boolean, Enabled As Boolean) As FilterEngineFieldValue
            ' The Enabled argument is stored in HasAccess, and the Enabled property keeps its
            ' default of True. Checked starts equal to CheckedByDefault.
            Dim item As New FilterEngineFieldValue With {.Text = Text, .Value = Value, .Checked = CheckedByDefault, .CheckedByDefault = CheckedByDefault, .HasAccess = Enabled}
            Return Add(item)
        End Function

        Public Overridable Overloads Sub RemoveAt(Index As Integer)
            MyBase.RemoveAt(Index)
        End Sub

        Public Overridable Overloads Sub Clear()
            MyBase.Clear()
        End Sub
    End Class

End Namespace
