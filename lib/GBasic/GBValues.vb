''' <summary>Conversions shared by the value classes.</summary>
Public Class GBConvert
    ''' <summary>
    ''' The value behind a database field or column (anything with a Value property) or a plain
    ''' value; Nothing for Null.
    ''' </summary>
    Public Shared Function FieldValue(ByVal Field As Object) As Object
        If Field Is Nothing OrElse TypeOf Field Is DBNull Then Return Nothing
        If TypeOf Field Is String OrElse TypeOf Field Is Date OrElse TypeOf Field Is Decimal OrElse Field.GetType().IsPrimitive Then Return Field
        Return FieldValue(Field.Value)
    End Function

    ''' <summary>The number behind a database field or column; 0 for Null.</summary>
    Public Shared Function FieldNumber(ByVal Field As Object) As Double
        Dim value As Object = FieldValue(Field)
        Return If(value Is Nothing, 0, CDbl(value))
    End Function
End Class

''' <summary>An integer value.</summary>
Public Class GBInteger
    Public Property Value As Integer

    Public Sub SQLToVB(ByVal Field As Object)
        Dim v As Object = GBConvert.FieldValue(Field)
        Value = If(v Is Nothing, 0, CInt(v))
    End Sub

    Public Function VBtoSQL(Optional ByVal BaseType As EDBDriverType = EDBDriverType.GDBDRIVER_Access) As String
        Return Value.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function
End Class

''' <summary>A number, and its form in SQL.</summary>
Public Class GBDouble
    Private m_Value As Double
    Private m_IsNull As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As Double)
        Me.Value = Value
    End Sub

    Public Property Value As Double
        Get
            Return m_Value
        End Get
        Set(ByVal value As Double)
            m_Value = value
            m_IsNull = False
        End Set
    End Property

    ''' <summary>True when the value was read as Null from the database.</summary>
    Public ReadOnly Property DoubleIsNull As Boolean
        Get
            Return m_IsNull
        End Get
    End Property

    Public Sub SQLToVB(ByVal Field As Object)
        Dim v As Object = GBConvert.FieldValue(Field)
        Value = If(v Is Nothing, 0, CDbl(v))
        m_IsNull = v Is Nothing
    End Sub

    ''' <summary>The number as an SQL literal, with a decimal point.</summary>
    Public Function VBtoSQL(Optional ByVal BaseType As EDBDriverType = EDBDriverType.GDBDRIVER_Access) As String
        Return Value.ToString("R", Globalization.CultureInfo.InvariantCulture)
    End Function
End Class

''' <summary>A yes/no value, and its form in SQL.</summary>
Public Class GBBoolean
    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As Boolean)
        Me.Value = Value
    End Sub

    Public Property Value As Boolean

    Public Sub SQLToVB(ByVal Field As Object, Optional ByVal BaseType As EDBDriverType = EDBDriverType.GDBDRIVER_Access)
        Dim v As Object = GBConvert.FieldValue(Field)
        Value = v IsNot Nothing AndAlso CBool(v)
    End Sub

    ''' <summary>Access writes True/False, SQL Server 1/0.</summary>
    Public Shared Function VBtoSQL(ByVal Value As Boolean, ByVal BaseType As EDBDriverType) As String
        If BaseType = EDBDriverType.GDBDRIVER_SQLServer Then Return If(Value, "1", "0")
        Return If(Value, "True", "False")
    End Function

    Public Function VBtoSQL(Optional ByVal BaseType As EDBDriverType = EDBDriverType.GDBDRIVER_Access) As String
        Return VBtoSQL(Value, BaseType)
    End Function
End Class

''' <summary>A date and time; the null date is Date.MinValue.</summary>
Public Class GBDate
    Public Property Value As Date

    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As Date)
        Me.Value = Value
    End Sub

    ''' <summary>The day of the value at 00:00:00.</summary>
    Public ReadOnly Property StartOfDay As Date
        Get
            Return Value.Date
        End Get
    End Property

    ''' <summary>The day of the value at 23:59:59.</summary>
    Public ReadOnly Property EndOfDay As Date
        Get
            Return Value.Date.AddDays(1).AddSeconds(-1)
        End Get
    End Property

    ''' <summary>The time of day as the user reads it, hh:mm:ss.</summary>
    Public ReadOnly Property TimeFormatString As String
        Get
            Return Value.ToString("HH:mm:ss")
        End Get
    End Property

    ''' <summary>The value in a Visual Basic 6 format, where nn stands for the minutes.</summary>
    Public Function FormatString(ByVal Style As String) As String
        Return Format(Value, Style.Replace("nn", "mm").Replace("hh", "HH"))
    End Function

    Public Function IsInfTo(ByVal Other As Object) As Boolean
        Return Value < ToDate(Other)
    End Function

    Public ReadOnly Property DateIsNull As Boolean
        Get
            Return Value = Date.MinValue
        End Get
    End Property

    Public Sub SetDateNull()
        Value = Date.MinValue
    End Sub

    ''' <summary>Clears both the day and the time.</summary>
    Public Sub SetDateTimeNull()
        Value = Date.MinValue
    End Sub

    ''' <summary>True when the value has no time of day.</summary>
    Public Function TimeIsNull() As Boolean
        Return Value.TimeOfDay = TimeSpan.Zero
    End Function

    Public Sub SQLToVB(ByVal Field As Object)
        Dim v As Object = GBConvert.FieldValue(Field)
        Value = If(v Is Nothing, Date.MinValue, CDate(v))
    End Sub

    ''' <summary>The date as the user reads it (short date of the culture).</summary>
    Public ReadOnly Property DateFormatString As String
        Get
            Return If(DateIsNull, "", Value.ToShortDateString())
        End Get
    End Property

    Public ReadOnly Property DateTimeFormatString As String
        Get
            Return If(DateIsNull, "", Value.ToShortDateString() & " " & Value.ToLongTimeString())
        End Get
    End Property

    ''' <summary>The date as an SQL literal for Access.</summary>
    Public ReadOnly Property DateFormatStringDB As String
        Get
            Return DateVBtoSQL(Value, EDBDriverType.GDBDRIVER_Access)
        End Get
    End Property

    ''' <summary>The date as yyyymmdd, as in the names of the daily folders.</summary>
    Public ReadOnly Property DateFormatStringRevDB As String
        Get
            Return FormatDateRevDB(Value)
        End Get
    End Property

    Public Shared Function FormatDateRevDB(ByVal Value As Date) As String
        Return Value.ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The day as an SQL literal: #MM/dd/yyyy# for Access, 'yyyy-MM-dd' for SQL Server.</summary>
    Public Shared Function DateVBtoSQL(ByVal Value As Date, ByVal BaseType As EDBDriverType) As String
        If BaseType = EDBDriverType.GDBDRIVER_SQLServer Then Return "'" & Value.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture) & "'"
        Return "#" & Value.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture) & "#"
    End Function

    Public Function DateVBtoSQL(ByVal BaseType As EDBDriverType) As String
        Return DateVBtoSQL(Value, BaseType)
    End Function

    ''' <summary>The date and time as an SQL literal.</summary>
    Public Shared Function DateTimeVBtoSQL(ByVal Value As Date, ByVal BaseType As EDBDriverType) As String
        If BaseType = EDBDriverType.GDBDRIVER_SQLServer Then Return "'" & Value.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "'"
        Return "#" & Value.ToString("MM/dd/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "#"
    End Function

    Public Function DateTimeVBtoSQL(ByVal BaseType As EDBDriverType) As String
        Return DateTimeVBtoSQL(Value, BaseType)
    End Function

    Public Function IsEgalTo(ByVal Other As Object) As Boolean
        Return Value = ToDate(Other)
    End Function

    Public Function IsSupTo(ByVal Other As Object) As Boolean
        Return Value > ToDate(Other)
    End Function

    Public Function IsSupOrEgalTo(ByVal Other As Object) As Boolean
        Return Value >= ToDate(Other)
    End Function

    Public Function IsInfOrEgalTo(ByVal Other As Object) As Boolean
        Return Value <= ToDate(Other)
    End Function

    Public Function IsToday() As Boolean
        Return Value.Date = Date.Today
    End Function

    Private Shared Function ToDate(ByVal Other As Object) As Date
        If TypeOf Other Is GBDate Then Return DirectCast(Other, GBDate).Value
        Return CDate(Other)
    End Function
End Class

''' <summary>A period of days, from StartDate to EndDate.</summary>
Public Class GBTimePeriod
    Public ReadOnly Property StartDate As New GBDate()
    Public ReadOnly Property EndDate As New GBDate()

    Public Sub New(ByVal StartDate As GBDate, ByVal EndDate As GBDate)
        Me.StartDate.Value = StartDate.Value
        Me.EndDate.Value = EndDate.Value
    End Sub
End Class
