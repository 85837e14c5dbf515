' Wraps a Date together with a null flag so that one value can hold either a date or no date.
' Date.MinValue doubles as the null marker: the Value setter flags MinValue as null, and the
' IsNull setter resets Value to MinValue. The public constructors and conversions all go through
' the SetValue overloads, and the string paths end in GetDateFromString, which tries an exact
' parse first and then a regex built from the format. The Add, To…String and ToSql helpers check
' IsNull before using Value, and return a null date, empty text, DBNull or "NULL" instead.
' CompareTo sorts null below any date, and DateRange_Nullable pairs two of these values.
Imports System.Text.RegularExpressions
Imports System.Globalization

<Serializable()> <System.ComponentModel.TypeConverterAttribute(GetType(BrareNex.Libraries.TypeConverters.DateTime_NullableTypeConverter))>
Public Structure DateTime_Nullable
    Implements IComparable, IComparable(Of DateTime_Nullable), IComparable(Of Date), _
                IComparer(Of DateTime_Nullable), IConvertible, Runtime.Serialization.ISerializable

    ''' <summary>
    ''' MinValue is also the null marker, so a date equal to it cannot be held as a real value:
    ''' storing it through Value flags the instance as null.
    ''' </summary>
    Public Shared ReadOnly MinValue As Date = Date.MinValue
    Public Shared ReadOnly MaxValue As Date = Date.MaxValue


#Region "Core Code"
    ''' <summary>
    ''' Writes both fields so that the deserializing constructor can restore the exact pair, even an
    ''' IsNull flag that does not match Value.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

        If info Is Nothing Then Throw New ArgumentNullException("info")
        info.AddValue("Value", Me.Value)
        info.AddValue("IsNull", Me.IsNull)
    End Sub

    ''' <summary>
    ''' Reads the fields directly and bypasses the property setters, so no MinValue-to-null
    ''' rewriting happens on load; Me.New() zero-fills the structure before the fields are assigned.
    ''' </summary>
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Me.New()

        If info Is Nothing Then Throw New ArgumentNullException("info")
        Me._Value = info.GetDateTime("Value")
        Me._IsNull = info.GetBoolean("IsNull")
    End Sub

    Private _Value As Date

    Public Property Value() As Date
        Get
            Return Me._Value
        End Get
        Set(ByVal value As Date)
            Me._Value = value

            ' Assigning MinValue marks the instance null, and any other date clears the flag; so
            ' setting a real date turns a null instance into a non-null one.
            If Me._Value = Date.MinValue Then
                Me._IsNull = True
            Else
                Me._IsNull = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' A zero-initialised structure, such as a plain Dim or a new array element, has IsNull False
    ''' with Value at MinValue. It stays that way until one of the setters or constructors runs.
    ''' </summary>
    Private _IsNull As Boolean

    Public Property IsNull() As Boolean
        Get
            Return Me._IsNull
        End Get
        Set(ByVal value As Boolean)
            Me._IsNull = value

            ' Only True rewrites Value. Setting False keeps the old Value, so a null instance set
            ' to False exposes MinValue as a non-null date.
            If Me._IsNull Then
                Me._Value = Date.MinValue
            End If
        End Set
    End Property

    Public Sub SetValue(ByVal dtm As System.DateTime)
        Me.Value = dtm
    End Sub

    Public Sub SetValue(ByVal dtm As DateTime_Nullable)
        'return null DATE if dtm is null
        If dtm.IsNull Then
            Me.IsNull = True
        Else
            Me.Value = dtm.Value
        End If
    End Sub


    ''' <summary>
    ''' Accepts loosely typed input such as field values. Nothing and DBNull become null, and
    ''' DateTime_Nullable and Date are copied. Other objects go through IsDate and CDate, which use
    ''' the current culture, and anything IsDate rejects becomes null instead of throwing.
    ''' </summary>
    Public Sub SetValue(ByVal Obj As Object)
        If Obj Is Nothing Then
            Me.IsNull = True
            Return
        End If

        If IsDBNull(Obj) Then
            Me.IsNull = True
        ElseIf TypeName(Obj) = GetType(DateTime_Nullable).Name Then
            ' The type is matched by name and read late-bound. A null source holds MinValue in
            ' Value, so assigning it through the Value setter leaves this instance null as well.
            Me.Value = CDate(Obj.Value)
            Obj.IsNull = Obj.IsNull
        ElseIf TypeName(Obj) = GetType(DateTime).Name Then
            ' Routes to the Date overload so that the MinValue check in the Value setter applies.
            Me.SetValue(CDate(Obj))
        ElseIf Not IsDate(Obj) Then
            Me.IsNull = True
        Else
            Me.Value = CDate(Obj)
        End If
    End Sub

    ''' <summary>
    ''' Blank or whitespace-only text gives null without parsing. Otherwise the parse result is
    ''' copied, so unparsable text also gives null instead of an exception.
    ''' </summary>
    Public Sub SetValue(ByVal DateString As String, Optional ByVal CustomFormat As String = "yyyy-MM-dd", Optional ByVal MaxTwoDigitYear As Integer = -10)
        If DateString Is Nothing OrElse DateString.Trim = "" Then
            Me.IsNull = True
        Else
            Dim retDate As DateTime_Nullable = GetDateFromString(DateString, CustomFormat, MaxTwoDigitYear)
            If retDate.IsNull Then
                Me.IsNull = True
            Else
                Me.Value = retDate.Value
            End If
        End If
    End Sub

    Public Sub SetValue()
        Me.IsNull = True
    End Sub

    ''' <summary>
    ''' Null prints as an empty string; otherwise Date.ToString uses the current culture's general
    ''' pattern.
    ''' </summary>
    Public Overrides Function ToString() As String
        If Me.IsNull Then
            Return ""
        Else
            Return Me.Value.ToString()
        End If
    End Function

    ''' <summary>
    ''' An empty DisplayFormat falls back to the parameterless ToString. The VB Format function
    ''' applies the pattern with the current culture.
    ''' </summary>
    Public Overloads Function ToString(ByVal DisplayFormat As String, Optional NullText As String = "") As String
        If Me.IsNull Then
            Return NullText
        ElseIf DisplayFormat = "" Then
            Return Me.ToString()
        Else
            Return Format(Me.Value, DisplayFormat)
        End If
    End Function

    Public Function ToLongDateString() As String
        If Me.IsNull Then
            Return ""
        Else
            Return Me.Value.ToLongDateString()
        End If
    End Function

    Public Function ToLongTimeString() As String
        If Me.IsNull Then
            Return ""
        Else
            Return Me.Value.ToLongTimeString()
        End If
    End Function

    Public Function ToShortDateString() As String
        If Me.IsNull Then
            Return ""
        Else
            Return Me.Value.ToShortDateString()
        End If
    End Function

    Public Function ToShortTimeString() As String
        If Me.IsNull Then
            Return ""
        Else
            Return Me.Value.ToShortTimeString()
        End If
    End Function

    ''' <summary>
    ''' Produces a value suited to a command parameter: DBNull for null, otherwise the Date, or the
    ''' same day at midnight when DatePartOnly is set.
    ''' </summary>
    Public Function ToSqlValue(Optional ByVal DatePartOnly As Boolean = False) As Object
        If IsNull Then
            Return DBNull.Value
        ElseIf Not DatePartOnly Then
            Return Me.Value
        Else
            Return New Date(Value.Year, Value.Month, Value.Day)
        End If
    End Function

    ''' <summary>
    ''' Returns any combination of Date, Hour and/or Minutes for this Value 
    ''' </summary>
    Public Function ToSqlValue(ByVal Hour As Boolean, ByVal Minute As Boolean, Optional ByVal Second As Boolean = True) As Object
        If IsNull Then
            Return DBNull.Value
        End If

        ' Starts from midnight of the same day and adds back only the chosen parts, so
        ' milliseconds are always dropped. For example, 14:35:20.5 with Hour True, Minute False
        ' and the default Second True gives 14:00:20.
        Dim retDTN As New Date(Value.Year, Value.Month, Value.Day, 0, 0, 0, 0)

        If Hour Then
            retDTN = retDTN.AddHours(Value.Hour)
        End If

        If Minute Then
            retDTN = retDTN.AddMinutes(Value.Minute)
        End If

        If Second Then
            retDTN = retDTN.AddSeconds(Value.Second)
        End If

        Return retDTN
    End Function

    ''' <summary>
    ''' Builds a literal for inlining into SQL text: the unquoted keyword NULL for null, otherwise
    ''' the date formatted with CustomFormat inside single quotes.
    ''' </summary>
    Public Function ToSqlString(Optional ByVal CustomFormat As String = "yyyy-MM-dd HH:mm:ss") As String
        If IsNull Then
            Return "NULL"
        Else
            Return "'" & Format(Value, CustomFormat) & "'"
        End If
    End Function

#Region "Addition/Subtraction"
    ''' <summary>
    ''' Each Add method returns a new instance and leaves this one unchanged, and a null stays null.
    ''' A result that lands exactly on MinValue is also read as null by the constructor, and
    ''' arithmetic past the Date range throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Function Add(ByVal x As TimeSpan) As DateTime_Nullable
        If IsNull Then
            Return DateTime_Nullable.GetNullDate
        Else
            Return New DateTime_Nullable(Value.Add(x))
        End If
    End Function

    Public Function AddDays(ByVal x As Double) As DateTime_Nullable
        If IsNull Then
            Return DateTime_Nullable.GetNullDate
        Else
            Return New DateTime_Nullable(Value.AddDays(x))
        End If
    End Function

    Public Function AddMonths(ByVal x As Integer) As DateTime_Nullable
        If IsNull Then
            Return DateTime_Nullable.GetNullDate
        Else
            Return New DateTime_Nullable(Value.AddMonths(x))
        End If
    End Function

    Public Function AddYears(ByVal x As Integer) As DateTime_Nullable
        If IsNull Then
            Return DateTime_Nullable.GetNullDate
        Else
            Return New DateTime_Nullable(Value.AddYears(x))
        End If
    End Function

    Public Function AddHours(ByVal x As Double) As DateTime_Nullable
        If IsNull Then
            Return DateTime_Nullable.GetNullDate
        Else
            Return New DateTime_Nullable(Value.AddHours(x))
        End If
    End Function

    Public Function AddMinutes(ByVal x As Double) As DateTime_Nullable
        If IsNull Then
            Return DateTime_Nullable.GetNullDate
        Else
            Return New DateTime_Nullable(Value.AddMinutes(x))
        End If
    End Function

    Public Function AddSeconds(ByVal x As Double) As DateTime_Nullable
        If IsNull Then
            Return DateTime_Nullable.GetNullDate
        Else
            Return New DateTime_Nullable(Value.AddSeconds(x))
        End If
    End Function

    Public Function AddMilliseconds(ByVal x As Double) As DateTime_Nullable
        If IsNull Then
            Return DateTime_Nullable.GetNullDate
        Else
            Return New DateTime_Nullable(Value.AddMilliseconds(x))
        End If
    End Function

    Public Function AddTicks(ByVal x As Long) As DateTime_Nullable
        If IsNull Then
            Return DateTime_Nullable.GetNullDate
        Else
            Return New DateTime_Nullable(Value.AddTicks(x))
        End If
    End Function

    ''' <summary>
    ''' A null instance yields a zero TimeSpan, the same result as subtracting an equal date.
    ''' </summary>
    Public Function Subtract(ByVal d As Date) As TimeSpan
        If IsNull Then
            Return New TimeSpan(0)
        Else
            Return Value.Subtract(d)
        End If
    End Function

    Public Function Subtract(ByVal ts As TimeSpan) As DateTime_Nullable
        If IsNull Then
            Return DateTime_Nullable.GetNullDate
        Else
            Return New DateTime_Nullable(Value.Subtract(ts))
        End If
    End Function
#End Region

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Every public constructor delegates to the matching SetValue overload, so the MinValue and
    ''' blank-text rules apply at construction too.
    ''' </summary>
    Public Sub New(ByVal dtm As System.DateTime)
        SetValue(dtm)
    End Sub

    Public Sub New(ByVal dtm As DateTime_Nullable)
        SetValue(dtm)
    End Sub

    Public Sub New(ByVal Obj As Object)
        SetValue(Obj)
    End Sub

    Public Sub New(ByVal DateString As String, Optional ByVal CustomFormat As String = "yyyy-MM-dd", Optional ByVal MaxTwoDigitYear As Integer = -10)
        SetValue(DateString, CustomFormat, MaxTwoDigitYear)
    End Sub

    Public Sub New(ByVal dtm As Date?)
        If dtm.HasValue Then
            SetValue(dtm.Value)
        Else
            SetValue()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The blank text takes the null branch of the string SetValue without any parsing, so the
    ''' result has IsNull True and Value MinValue.
    ''' </summary>
    Public Shared Function GetNullDate() As DateTime_Nullable
        Dim retDate As New DateTime_Nullable("", "", -10)
        Return retDate
    End Function

    ''' <summary>
    ''' Today and Now are read again on each access, so two reads can differ.
    ''' </summary>
    Public Shared ReadOnly Property Today() As DateTime_Nullable
        Get
            Dim retDate As New DateTime_Nullable(Date.Today)
            Return retDate
        End Get
    End Property

    Public Shared ReadOnly Property Now() As DateTime_Nullable
        Get
            Dim retDate As New DateTime_Nullable(Date.Now)
            Return retDate
        End Get
    End Property


    ''' <summary>
    ''' Returns a date for any format given. 
    ''' Non Numeric characters between dates are optional
    ''' </summary>
    ''' <param name="SourceText"></param>
    ''' <param name="CustomFormat"></param>
    ''' <param name="MaxTwoDigitYear">The last year of the two-digit-year window, or below 100 the years before this one that it ends: 0 ends it this year, -10 ten years ahead</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Comon Formats: yyyy-MM-dd  HH:mm:ss
    ''' </remarks>
    Public Shared Function GetDateFromString(ByVal SourceText As String, Optional ByVal CustomFormat As String = "yyyy-MM-dd", Optional ByVal MaxTwoDigitYear As Integer = -10) As DateTime_Nullable

        'check for default format
        Dim retDate As DateTime_Nullable
        Dim objDate As Date

        If CustomFormat <> "" Then
            ' Strict pass first: the whole text must match the pattern under the invariant
            ' culture. If it does not, or if CustomFormat is empty, the regex pass below is tried.
            If Date.TryParseExact(SourceText, CustomFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, objDate) Then
                retDate = New DateTime_Nullable(objDate)
                Return retDate
            End If
        End If

        'use RegEx
        'replace format with RegEx string
        Dim strRegEx As String = CustomFormat.Replace("MM", "(?<month>\d{1,2})")
        ' Replace is case-sensitive, so MM for month and mm for minute stay distinct, and yyyy is
        ' replaced before yy so that a four-digit token is not split in two. Literal parts of the
        ' format such as dashes and colons stay in the pattern as they are. For example,
        ' yyyy-MM-dd becomes (?<year>\d{2,4})-(?<month>\d{1,2})-(?<day>\d{1,2}), which accepts
        ' one-digit months and days that the exact parse refused.
        strRegEx = strRegEx.Replace("dd", "(?<day>\d{1,2})")
        strRegEx = strRegEx.Replace("yyyy", "(?<year>\d{2,4})")
        strRegEx = strRegEx.Replace("yy", "(?<year>\d{2,2})")
        strRegEx = strRegEx.Replace("HH", "(?<hour>\d{1,2})")
        strRegEx = strRegEx.Replace("mm", "(?<minute>\d{1,2})")
        strRegEx = strRegEx.Replace("ss", "(?<second>\d{1,2})")
        ' Word boundaries stop a match from starting or ending inside a longer run of letters or
        ' digits.
        strRegEx = "\b" & strRegEx & "\b"

        'Truncate SourceText
        Dim truncatedString As String = SourceText
        ' A prefix as long as the format is kept as a second candidate. It matches when the full
        ' text fails, for example when letters run straight on after the date and break the
        ' closing word boundary.
        If SourceText.Length >= CustomFormat.Length Then
            truncatedString = SourceText.Substring(0, CustomFormat.Length)
        End If


        If Not Regex.IsMatch(SourceText, strRegEx) Then
            If Not Regex.IsMatch(truncatedString, strRegEx) Then
                Return GetNullDate()
            Else
                SourceText = truncatedString
            End If
        End If

        Dim m As Match

        Try
            ' Groups are read by name. A group the format lacks yields empty text, and CInt of
            ' that throws so the Catch returns null; this is why the time groups are only read
            ' when the pattern contains them.
            m = Regex.Match(SourceText, strRegEx)

            'Return time values from regex
            Dim hour As Integer = Nothing
            ' Hour, minute and second stay 0, which is midnight, when the format has no time
            ' tokens.
            If strRegEx.Contains("hour") Then
                hour = CInt(m.Groups("hour").Value)
            End If
            Dim minute As Integer = Nothing
            If strRegEx.Contains("minute") Then
                minute = CInt(m.Groups("minute").Value)
            End If
            Dim second As Integer = Nothing
            If strRegEx.Contains("second") Then
                second = CInt(m.Groups("second").Value)
            End If

            'Return date values from regex
            Dim year, month, day As Integer
            ' The raw text is kept so that the four-character year 0000 can be told apart from a
            ' two-digit 00, which the window conversion below maps to a real year.
            Dim year_text As String = CStr(m.Groups("year").Value)
            year = CInt(year_text)
            month = CInt(m.Groups("month").Value)
            day = CInt(m.Groups("day").Value)

            'Check for invalid date
            If year_text = "0000" Or year > 3000 Or month = 0 Or month > 12 Or day = 0 Or day > 31 Then
                ' These range checks only catch plain junk. A day the month lacks, such as 31 in a
                ' 30-day month, passes here and is caught when the Date constructor throws below.
                Return GetNullDate()
            End If

            'Convert 2-digit year to 4-digit year
            If year < 100 Then
                ' Any window value below 100, zero and negatives included, is taken as the number
                ' of years before the current year that the window ends; 100 or more is used
                ' directly as the last year of the window. With -10 and current year Y the window
                ' ends at Y+10, so two-digit years map into Y-89 to Y+10.
                If MaxTwoDigitYear < 100 Then
                    MaxTwoDigitYear = Today.Value.Year - MaxTwoDigitYear
                End If
                ' Any parsed year below 100 is converted, including a yyyy token that matched only
                ' two digits or text such as 0099.
                year = ToFourDigitYear(year, MaxTwoDigitYear)
            End If

            'Assign to date and return
            Dim newDate As New Date(year, month, day, hour, minute, second)
            retDate = New DateTime_Nullable(newDate)
        Catch ex As Exception
            ' Exceptions raised inside this block become a null result rather than reaching the
            ' caller.
            retDate = GetNullDate()
        End Try

        Return retDate
    End Function

    ''' <summary>
    ''' Relative words depend on whole calendar days between today and the date's midnight: -1
    ''' tomorrow, 0 today, 1 yesterday, other positive values below 7 the English weekday name of the
    ''' DayOfWeek enum. The time is appended only to relative words; other dates use CustomFormat
    ''' alone.
    ''' </summary>
    Public Shared Function FormatRelativeDate(ByVal value As Date, Optional ByVal CustomFormat As String = "d MMMM yyyy", Optional ByVal ShowTime As Boolean = False) As String
        Dim strRel As String = ""

        ' The time is stripped so that the day difference counts whole calendar days; for example,
        ' any time on the previous day gives Days 1.
        Dim dt As New Date(value.Year, value.Month, value.Day)

        If Today.Subtract(dt).Days = -1 Then
            strRel = "Tomorrow"
        ElseIf Today.Subtract(dt).Days = 0 Then
            strRel = "Today"
        ElseIf Today.Subtract(dt).Days = 1 Then
            strRel = "Yesterday"
        ElseIf Today.Subtract(dt).Days > 0 AndAlso Today.Subtract(dt).Days < 7 Then
            strRel = value.DayOfWeek.ToString
        End If

        If strRel <> "" Then
            If ShowTime Then
                strRel += " at " & Format(value, "HH:mm")
            End If
        Else
            strRel = Format(value, CustomFormat)
        End If

        Return strRel
    End Function

    ''' <summary>
    ''' Converts 2-Digit-Year to 4-Digit-Year. 
    ''' Pass 0 for 1900 to 1999 range, pass -10 for 20 years before and 80 years after
    ''' </summary>
    Public Shared Function ToFourDigitYear(ByVal Year As Integer, ByVal MaxTwoDigitYear As Integer) As Integer
        ' No window conversion happens here: MaxTwoDigitYear goes straight to the calendar's
        ' TwoDigitYearMax. The calendar maps a year below 100 into the hundred years ending there;
        ' for example, with 2049, 49 gives 2049 and 50 gives 1950. Years of 100 or more come back
        ' unchanged.
        Dim g As GregorianCalendar = New GregorianCalendar
        g.TwoDigitYearMax = MaxTwoDigitYear
        Return g.ToFourDigitYear(Year)
    End Function

    Public Shared Function ToFourDigitYear(ByVal dtmValue As DateTime_Nullable, ByVal MaxTwoDigitYear As Integer) As DateTime_Nullable
        ' Years above 1000 are returned as they are, and from 100 to 1000 the calendar leaves the
        ' year alone. So only dates with a year below 100 are rebuilt, keeping month, day and time
        ' down to the millisecond.
        If dtmValue.IsNull OrElse dtmValue.Value.Year > 1000 Then
            Return dtmValue
        End If

        Dim dtm As Date = dtmValue.Value
        Return New DateTime_Nullable(New Date(ToFourDigitYear(dtm.Year, MaxTwoDigitYear), dtm.Month, dtm.Day, dtm.Hour, dtm.Minute, dtm.Second, dtm.Millisecond))
    End Function

    ''' <summary>
    ''' Returns this instance unless it is null, which lets callers chain fallbacks such as
    ''' a.OnNull(b).OnNull(DateTime_Nullable.Today).
    ''' </summary>
    Public Function OnNull(ByVal dtmAlternate As DateTime_Nullable) As DateTime_Nullable
        If Not Me.IsNull Then Return Me
        Return dtmAlternate
    End Function

#Region "Type Conversions"
    ''' <summary>
    ''' Narrowing because null collapses to MinValue. Converting back with the Date widening
    ''' operator restores null, so the round trip keeps a null as null.
    ''' </summary>
    Public Shared Narrowing Operator CType(ByVal d As DateTime_Nullable) As System.DateTime
        If d.IsNull Then
            Return Date.MinValue
        Else
            Return d.Value
        End If
    End Operator

    Public Shared Widening Operator CType(ByVal d As Date) As DateTime_Nullable
        If d = Date.MinValue Then
            Return DateTime_Nullable.GetNullDate
        Else
            Return New DateTime_Nullable(d)
        End If
    End Operator

    Public Shared Widening Operator CType(ByVal d As DateTime_Nullable) As System.Nullable(Of Date)
        If d.IsNull Then
            Return New System.Nullable(Of Date)
        Else
            Return New System.Nullable(Of Date)(CType(d.Value, Date))
        End If
    End Operator

    Public Shared Widening Operator CType(ByVal d As System.Nullable(Of Date)) As DateTime_Nullable
        If d.HasValue = False Then
            Return DateTime_Nullable.GetNullDate
        Else
            Return New DateTime_Nullable(CType(d.Value, Date))
        End If
    End Operator

    ''' <summary>
    ''' Lets a DBNull field value be assigned directly; any DBNull gives null.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal Value As System.DBNull) As DateTime_Nullable
        Return DateTime_Nullable.GetNullDate
    End Operator

    ''' <summary>
    ''' Returns a null date if not completely filled
    ''' </summary>
    ''' <remarks>
    ''' Format: yyyy-MM-dd HH:mm:ss
    ''' Numbers without a leading 0 must be filled out. 
    ''' E.g. 2009-07-09 12:05.9 instead of 2009-7-09 12:05:9
    ''' </remarks>
    Public Shared Widening Operator CType(ByVal s As System.String) As DateTime_Nullable
        ' Uses the string constructor's defaults, format yyyy-MM-dd and window -10. Blank text, or
        ' text that neither parses exactly nor matches the regex, gives null.
        Return New DateTime_Nullable(s)
    End Operator

    Public Shared Narrowing Operator CType(ByVal d As DateTime_Nullable) As System.String
        Return d.ToString()
    End Operator
#End Region

#Region "Operators"
    ''' <summary>
    ''' Equality goes through CompareTo, so two nulls are equal and a null equals no date except
    ''' Date.MinValue. The Date overloads wrap MinValue into null before comparing.
    ''' </summary>
    Public Overloads Shared Operator =(ByVal d1 As DateTime_Nullable, ByVal d2 As DateTime_Nullable) As Boolean
        Return d1.CompareTo(d2) = 0
    End Operator

    Public Overloads Shared Operator <>(ByVal d1 As DateTime_Nullable, ByVal d2 As DateTime_Nullable) As Boolean
        Return d1.CompareTo(d2) <> 0
    End Operator

    Public Overloads Shared Operator =(ByVal d1 As DateTime_Nullable, ByVal d2 As Date) As Boolean
        Return d1.CompareTo(d2) = 0
    End Operator

    Public Overloads Shared Operator <>(ByVal d1 As DateTime_Nullable, ByVal d2 As Date) As Boolean
        Return d1.CompareTo(d2) <> 0
    End Operator

    Public Overloads Shared Operator =(ByVal d1 As Date, ByVal d2 As DateTime_Nullable) As Boolean
        Return d2.CompareTo(d1) = 0
    End Operator

    Public Overloads Shared Operator <>(ByVal d1 As Date, ByVal d2 As DateTime_Nullable) As Boolean
        Return d2.CompareTo(d1) <> 0
    End Operator

    ''' <summary>
    ''' Unlike CompareTo, which sorts null first, the ordering operators return False whenever
    ''' either side is null. So for a null d, both d &lt; x and d &gt;= x are False.
    ''' </summary>
    Public Shared Operator <(ByVal d1 As DateTime_Nullable, ByVal d2 As DateTime_Nullable) As Boolean
        If d1.IsNull Or d2.IsNull Then
            Return False
        Else
            Return Date.Compare(d1.Value, d2.Value) < 0
        End If
    End Operator

    Public Shared Operator >(ByVal d1 As DateTime_Nullable, ByVal d2 As DateTime_Nullable) As Boolean
        If d1.IsNull Or d2.IsNull Then
            Return False
        Else
            Return Date.Compare(d1.Value, d2.Value) > 0
        End If
    End Operator

    Public Shared Operator <=(ByVal d1 As DateTime_Nullable, ByVal d2 As DateTime_Nullable) As Boolean
        If d1.IsNull Or d2.IsNull Then
            Return False
        Else
            Return Date.Compare(d1.Value, d2.Value) <= 0
        End If
    End Operator

    Public Shared Operator >=(ByVal d1 As DateTime_Nullable, ByVal d2 As DateTime_Nullable) As Boolean
        If d1.IsNull Or d2.IsNull Then
            Return False
        Else
            Return Date.Compare(d1.Value, d2.Value) >= 0
        End If
    End Operator
#End Region

#Region "IComparable Implementation"
    ''' <summary>
    ''' The argument is wrapped through the Object constructor, so Nothing, DBNull and any text
    ''' IsDate rejects all compare as null.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim dtm As New DateTime_Nullable(obj)
        Return CompareTo(dtm)
    End Function

#End Region

#Region "IComparable(Of DateTime) Implementation"
    Public Function CompareTo(ByVal other As System.DateTime) As Integer Implements IComparable(Of Date).CompareTo
        Return CompareTo(New BrareNex.Libraries.DateTime_Nullable(other))
    End Function

#End Region

#Region "IComparable(Of DateTime_Nullable) Implementation"
    ''' <summary>
    ''' Null sorts before every date and equals another null; two dates compare by Value, time
    ''' included.
    ''' </summary>
    Public Function CompareTo(ByVal other As BrareNex.Libraries.DateTime_Nullable) As Integer Implements IComparable(Of DateTime_Nullable).CompareTo
        If Not (Me.IsNull) And Not (other.IsNull) Then
            Return Me.Value.CompareTo(other.Value)
        ElseIf (Me.IsNull) And (other.IsNull) Then
            Return 0
        ElseIf Me.IsNull Then
            Return -1 'its small
        Else
            Return 1
        End If
    End Function

#End Region

#Region "IComparer(Of DateTime_Nullable) Implementation"
    ''' <summary>
    ''' Lets any instance act as the comparer when sorting collections of this type; its own value
    ''' plays no part.
    ''' </summary>
    Public Function Compare(ByVal x As BrareNex.Libraries.DateTime_Nullable, ByVal y As BrareNex.Libraries.DateTime_Nullable) As Integer Implements IComparer(Of DateTime_Nullable).Compare
        Return x.CompareTo(y)
    End Function

#End Region

    ''' <summary>
    ''' Sets the day part of the date to the given value
    ''' </summary>
    Public Function ToNewDate_WithDay(ByVal day As Integer) As DateTime_Nullable
        ' These builders use Value without checking IsNull, so a null instance contributes
        ' MinValue's year 1 and January. The Date constructor throws for a day the month does not
        ' have, for example 31 in a 30-day month.
        Return New DateTime_Nullable(New Date(Value.Year, Value.Month, day))
    End Function

    ''' <summary>
    ''' Sets the month part of the date to the given value
    ''' </summary>
    Public Function ToNewDate_WithMonth(ByVal month As Integer) As DateTime_Nullable
        Return New DateTime_Nullable(New Date(Value.Year, month, Value.Day))
    End Function

    ''' <summary>
    ''' Sets the year part of the date to the given value
    ''' </summary>
    Public Function ToNewDate_WithYear(ByVal year As Integer) As DateTime_Nullable
        Return New DateTime_Nullable(New Date(year, Value.Month, Value.Day))
    End Function

    Public Function Time(ByVal Hour As Byte, ByVal Minute As Byte, Optional ByVal Second As Byte = 0) As DateTime_Nullable
        ' Hour must be 0 to 23, and Minute and Second 0 to 59, or the Date constructor throws; any
        ' milliseconds of Value are dropped.
        Return New DateTime_Nullable(New Date(Value.Year, Value.Month, Value.Day, Hour, Minute, Second))
    End Function

    ''' <summary>
    ''' Generates a String on how to display to dates together in a 'natural' way.
    ''' E.g. 1-3 of July 2009 instead of 
    ''' </summary>
    ''' <param name="dtm1"></param>
    ''' <param name="dtm2"></param>
    ''' <param name="MonthFormat">Standard format string for the month (M, MM, MMM, MMMM). E.g. MMM</param>
    ''' <param name="DayFormat">Standard format string for the day. E.g. dd OR ddd</param>
    ''' <param name="RangeSep">Seperator for the timerange. E.g. " - "</param>
    ''' <param name="SepChar">Seperator for Day, Month and Year</param>
    ''' <returns>RangeString</returns>
    ''' <remarks>Possible differences:
    ''' - Both dates equal Date1 
    ''' - Same year and month Start.Day - End.Day/Month/Year 
    ''' - Same year End.Day/Month - End.Day/Month/Year 
    ''' </remarks>
    Public Shared Function GenerateDateRangeString(ByVal dtm1 As DateTime_Nullable, ByVal dtm2 As DateTime_Nullable, Optional ByVal MonthFormat As String = "MMMM", Optional ByVal DayFormat As String = "d", Optional ByVal RangeSep As String = " - ", Optional ByVal SepChar As String = " ", Optional ByVal NullString As String = "Not Specified") As String

        ' Built before DayFormat is padded below, so the full pattern stays, for example, d MMMM
        ' yyyy.
        Dim Format As String = DayFormat & SepChar & MonthFormat & SepChar & "yyyy"
        ' A one-letter pattern such as d would be read as a standard format, the short date. The
        ' trailing space makes it a custom pattern that yields only the day number, and Trim
        ' removes the space afterwards.
        If DayFormat.Length = 1 Then DayFormat &= " "

        If dtm1.IsNull Or dtm2.IsNull Then
            Return NullString
        ElseIf dtm1 = dtm2 Then
            ' Equality includes the time, so two different times on the same day skip this branch
            ' and give a range such as 5 - 5 followed by the month and year.
            Return dtm1.ToString(Format, "")
        ElseIf dtm1.Value.Month = dtm2.Value.Month AndAlso dtm1.Value.Year = dtm2.Value.Year Then
            ' Same month and year: only the start day, then the full end date. For example, days 1
            ' and 3 of July with the defaults give 1 - 3 July followed by the year.
            Return dtm1.ToString(DayFormat, "").Trim & RangeSep & dtm2.ToString(Format, "")
        ElseIf dtm1.Value.Year = dtm2.Value.Year Then
            ' Same year: the start drops SepChar plus yyyy from the pattern, giving for example 30
            ' June - 2 July followed by the year.
            Return dtm1.ToString(Format.Replace(SepChar & "yyyy", ""), "") & RangeSep & dtm2.ToString(Format, "")
        Else
            Return dtm1.ToString(Format, "") & RangeSep & dtm2.ToString(Format, "")
        End If
    End Function

    ''' <summary>
    ''' Reports DateTime to callers that branch on the IConvertible type code.
    ''' </summary>
    Public Function GetTypeCode() As TypeCode Implements IConvertible.GetTypeCode
        Return TypeCode.DateTime
    End Function

    ''' <summary>
    ''' A null instance yields MinValue.
    ''' </summary>
    Public Function ToDateTime(ByVal provider As IFormatProvider) As Date Implements IConvertible.ToDateTime
        Return Me.Value
    End Function

    Public Function ToDateTimeN() As Date?
        If Me.IsNull Then
            Return Nothing
        Else
            Return Me.Value
        End If
    End Function

    ''' <summary>
    ''' Ignores the provider and always uses the yyyy-MM-dd HH:mm:ss pattern, with null as empty
    ''' text.
    ''' </summary>
    Public Overloads Function ToString(ByVal provider As IFormatProvider) As String Implements IConvertible.ToString
        Return Me.ToString("yyyy-MM-dd HH:mm:ss", "")
    End Function

    Public Function ToType(ByVal conversionType As Type, ByVal provider As IFormatProvider) As Object Implements IConvertible.ToType
        ' Types are matched by name. A Date target gets Value, which is MinValue when null; any
        ' other target gets ToSqlValue, that is DBNull or the Date.
        If conversionType.Name = GetType(Date).Name Then
            Return Me.Value
        Else
            Return Me.ToSqlValue
        End If
    End Function

#Region " Unimplemented IConvertible Methods "
    Public Function ToBoolean(ByVal provider As System.IFormatProvider) As Boolean Implements IConvertible.ToBoolean
        ' True exactly when a date is present.
        Return Not Me.IsNull
    End Function

    Public Function ToByte(ByVal provider As System.IFormatProvider) As Byte Implements IConvertible.ToByte
    End Function

    Public Function ToChar(ByVal provider As System.IFormatProvider) As Char Implements IConvertible.ToChar
    End Function

    Public Function ToDecimal(ByVal provider As System.IFormatProvider) As Decimal Implements IConvertible.ToDecimal
    End Function

    Public Function ToDouble(ByVal provider As System.IFormatProvider) As Double Implements IConvertible.ToDouble
    End Function

    Public Function ToUInt16(ByVal provider As System.IFormatProvider) As UInt16 Implements IConvertible.ToUInt16
    End Function

    Public Function ToUInt32(ByVal provider As System.IFormatProvider) As UInt32 Implements IConvertible.ToUInt32
    End Function

    Public Function ToUInt64(ByVal provider As System.IFormatProvider) As UInt64 Implements IConvertible.ToUInt64
    End Function

    Public Function ToInt16(ByVal provider As System.IFormatProvider) As Int16 Implements IConvertible.ToInt16
    End Function

    Public Function ToInt32(ByVal provider As System.IFormatProvider) As Int32 Implements IConvertible.ToInt32
    End Function

    Public Function ToInt64(ByVal provider As System.IFormatProvider) As Long Implements IConvertible.ToInt64
    End Function

    Public Function ToSByte(ByVal provider As System.IFormatProvider) As SByte Implements IConvertible.ToSByte
    End Function

    Public Function ToSingle(ByVal provider As System.IFormatProvider) As Single Implements IConvertible.ToSingle
    End Function
#End Region

End Structure

#Region "Date Range Structure"
''' <summary>
''' Holds two independent ends, and either one may be null on its own.
''' </summary>
<Serializable()> Public Structure DateRange_Nullable
    Public Start As DateTime_Nullable
    Public [End] As DateTime_Nullable

    Public ReadOnly Property IsNull As Boolean
        Get
            ' Counts as null only when both ends are null, so a range with just one end set is not
            ' null.
            Return Start.IsNull AndAlso [End].IsNull
        End Get
    End Property

    Public Sub New(ByVal mStart As DateTime_Nullable, ByVal mEnd As DateTime_Nullable)
        Me.Start = mStart
        Me.End = mEnd
    End Sub

    Public Overrides Function ToString() As String
        Return Start.ToString() & " - " & [End].ToString()
    End Function

    Public Overloads Function ToString(ByVal Format As String, Optional ByVal Separator As String = "-") As String
        ' Null ends print as empty text through DateTime_Nullable.ToString with a format, and
        ' Separator is padded with a space on each side.
        Return Start.ToString(Format) & " " & Separator & " " & [End].ToString(Format)
    End Function

    ''' <summary>
    ''' Both ends are null, so IsNull is True.
    ''' </summary>
    Public Shared Function Empty() As DateRange_Nullable
        Return New DateRange_Nullable(DateTime_Nullable.GetNullDate, DateTime_Nullable.GetNullDate)
    End Function
End Structure
#End Region
