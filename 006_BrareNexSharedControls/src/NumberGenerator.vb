''' <summary>
''' Wraps the shared number generator info as a row-friendly object: it maps the base ID and Name
''' onto column-named properties, loads itself from a DataRow with those columns, exports itself as
''' a one-row DataTable, and also serves as an equality comparer. Both comparers treat two
''' generators as equal when their next generated number, ID and name all match. They hash on the
''' next generated number only.
''' </summary>
<Serializable()>
Public Class NumberGenerator
    Inherits BrareNex.Common.NumberGeneratorInfo
    Implements System.Collections.IEqualityComparer
    Implements System.Collections.Generic.IEqualityComparer(Of NumberGenerator)

    Property NumberGeneratorID() As Short
        Get
            Return Me.ID
        End Get
        Set(ByVal value As Short)
            Me.ID = value
        End Set
    End Property

    Shadows Property NumberGenerator() As String
        Get
            Return Me.Name
        End Get
        Set(ByVal value As String)
            Me.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Expects all six columns to be present. The numeric columns are converted implicitly to the
    ''' property types, so a DBNull in NumberGeneratorID, NrDigits or NextSeqNo fails the
    ''' conversion, while the string columns turn DBNull into an empty string.
    ''' </summary>
    Sub LoadData(ByVal Row As DataRow)
        NumberGeneratorID = Row("NumberGeneratorID")
        NumberGenerator = Row("NumberGenerator").ToString
        Prefix = Row("Prefix").ToString
        NrDigits = Row("NrDigits")
        Suffix = Row("Suffix").ToString
        NextSeqNo = Row("NextSeqNo")
    End Sub

    ''' <summary>
    ''' With no arguments the ID is -1 and the name is empty; prefix, digits, suffix and sequence
    ''' are left as the base constructor sets them.
    ''' </summary>
    Sub New(Optional ByVal ID As Short = -1, Optional ByVal Desc As String = "")
        NumberGeneratorID = ID
        NumberGenerator = Desc
    End Sub

    Sub New(Row As DataRow)
        LoadData(Row)
    End Sub

    Sub New(Src As BrareNex.Common.NumberGeneratorInfo)
        MyBase.New(Src)
    End Sub

    Function ToDataTable() As DataTable
        Dim Res As New DataTable
        Res.Columns.Add("NumberGeneratorID", GetType(Short))
        Res.Columns.Add("NumberGenerator", GetType(String))
        Res.Columns.Add("Prefix", GetType(String))
        Res.Columns.Add("NrDigits", GetType(Byte))
        Res.Columns.Add("Suffix", GetType(String))
        Res.Columns.Add("NextSeqNo", GetType(Integer))
        ' This extra column holds the value computed by GetNextGeneratedNumber rather than a
        ' stored field, so loading the table back through LoadData ignores it.
        Res.Columns.Add("NextGeneratedNumber", GetType(String))
        Res.Rows.Add(NumberGeneratorID, NumberGenerator, Prefix, NrDigits, Suffix, NextSeqNo, GetNextGeneratedNumber)
        Return Res
    End Function

    Function Equals1(ByVal x As NumberGenerator, ByVal y As NumberGenerator) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of NumberGenerator).Equals
        Return x.GetNextGeneratedNumber = y.GetNextGeneratedNumber And x.NumberGeneratorID = y.NumberGeneratorID And x.NumberGenerator = y.NumberGenerator
    End Function

    Function GetHashCode1(ByVal obj As NumberGenerator) As Integer Implements System.Collections.Generic.IEqualityComparer(Of NumberGenerator).GetHashCode
        ' Hashing on the generated number alone stays consistent with Equals1, since generators it
        ' calls equal always share that number.
        Return obj.GetNextGeneratedNumber.GetHashCode
    End Function

    ''' <summary>
    ''' The arguments are typed Object, so these members are resolved by late binding and each
    ''' argument must expose all three at run time.
    ''' </summary>
    Shadows Function Equals(x As Object, y As Object) As Boolean Implements System.Collections.IEqualityComparer.Equals
        Return x.GetNextGeneratedNumber = y.GetNextGeneratedNumber And _
            x.NumberGeneratorID = y.NumberGeneratorID And _
            x.NumberGenerator = y.NumberGenerator
    End Function

    Shadows Function GetHashCode(obj As Object) As Integer Implements System.Collections.IEqualityComparer.GetHashCode
        Return obj.GetNextGeneratedNumber.GetHashCode
    End Function
End Class
