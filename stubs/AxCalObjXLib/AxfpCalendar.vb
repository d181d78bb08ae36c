' Stand-in for the ActiveX calendar control fpCalendar and its Windows Forms wrapper AxfpCalendar,
' which do not exist on this machine. A Windows Forms control of its own (a MonthCalendar can't take
' the translated month and day names or the colours of its parts): it shows one month, with the
' month name and the year in its title, the day names under them and the days in a grid. A click on
' a day, the arrows of the title or the keys select a date between DateMin and DateMax and raise
' Change. The designer's OcxState is accepted and kept; the stand-in reads nothing from it.
Imports System.ComponentModel
Imports System.Globalization

''' <summary>Arguments of Change: the date now selected.</summary>
Public Class _DfpCalendarEvents_ChangeEvent
    Private ReadOnly m_NewYear As Integer
    Private ReadOnly m_NewMonth As Integer
    Private ReadOnly m_NewDay As Integer

    Public Sub New(ByVal newYear As Integer, ByVal newMonth As Integer, ByVal newDay As Integer)
        m_NewYear = newYear
        m_NewMonth = newMonth
        m_NewDay = newDay
    End Sub

    Public ReadOnly Property NewYear() As Integer
        Get
            Return m_NewYear
        End Get
    End Property

    ''' <summary>The month, 1 to 12.</summary>
    Public ReadOnly Property NewMonth() As Integer
        Get
            Return m_NewMonth
        End Get
    End Property

    ''' <summary>The day of the month, 1 to 31.</summary>
    Public ReadOnly Property NewDay() As Integer
        Get
            Return m_NewDay
        End Get
    End Property
End Class

''' <summary>A month calendar whose selected date is Year, Month and Day.</summary>
Public Class AxfpCalendar
    Inherits Control
    Implements ISupportInitialize

    ''' <summary>The parts of the calendar that the Element properties style.</summary>
    Private Enum CalendarElement
        ''' <summary>The month name in the title.</summary>
        MonthTitle = 1
        ''' <summary>The year in the title.</summary>
        YearTitle = 3
        ''' <summary>The row of day names.</summary>
        DayNames = 4
        ''' <summary>The cell of one day; its ElementIndex is the day of the month it marks.</summary>
        DaySelected = 6
        ''' <summary>The text of the day that DaySelected marks.</summary>
        DaySelectedText = 8
    End Enum

    ''' <summary>The look of one part of the calendar.</summary>
    Private Class ElementLook
        Public ForeColor As Color = Color.Empty
        Public BackColor As Color = Color.Empty
        Public Index As Integer
        Public TextStyle As Integer
        Public TextWrap As Boolean
    End Class

    Private Const Weeks As Integer = 6
    Private Const Weekdays As Integer = 7

    Private ReadOnly m_Looks As New Dictionary(Of Integer, ElementLook)
    Private ReadOnly m_MonthNames(12) As String
    Private ReadOnly m_DayNames(7) As String
    Private m_Date As Date = Date.Today
    Private m_DateMin As String = ""
    Private m_DateMax As String = ""
    Private m_DisplayFormat As Integer = 2
    Private m_Element As Integer
    Private m_OcxState As AxHost.State
    Private m_Initializing As Boolean

    ''' <summary>Raised when the selected date has changed, by the user or by CurrentDate.</summary>
    Public Event Change(ByVal sender As Object, ByVal e As _DfpCalendarEvents_ChangeEvent)

    Public Sub New()
        Dim names As DateTimeFormatInfo = CultureInfo.CurrentCulture.DateTimeFormat
        For i As Integer = 1 To 12
            m_MonthNames(i) = names.MonthNames(i - 1)
        Next
        For i As Integer = 1 To 7
            m_DayNames(i) = names.DayNames(i - 1)
        Next
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.Selectable, True)
        BackColor = SystemColors.Window
        ForeColor = SystemColors.WindowText
        TabStop = True
    End Sub

#Region "Properties"

    ''' <summary>The year of the selected date.</summary>
    Public ReadOnly Property Year() As Integer
        Get
            Return m_Date.Year
        End Get
    End Property

    ''' <summary>The month of the selected date, 1 to 12.</summary>
    Public ReadOnly Property Month() As Integer
        Get
            Return m_Date.Month
        End Get
    End Property

    ''' <summary>The day of the selected date, 1 to 31.</summary>
    Public ReadOnly Property Day() As Integer
        Get
            Return m_Date.Day
        End Get
    End Property

    ''' <summary>The selected date, which the calendar shows; setting another one raises Change.</summary>
    Public Property CurrentDate() As Date
        Get
            Return m_Date
        End Get
        Set(ByVal value As Date)
            SelectDate(value.Date)
        End Set
    End Property

    ''' <summary>The first date the user may select, as yyyymmdd; "" sets no limit.</summary>
    Public Property DateMin() As String
        Get
            Return m_DateMin
        End Get
        Set(ByVal value As String)
            ParseLimit(value)
            m_DateMin = If(value, "")
            Invalidate()
        End Set
    End Property

    ''' <summary>The last date the user may select, as yyyymmdd; "" sets no limit.</summary>
    Public Property DateMax() As String
        Get
            Return m_DateMax
        End Get
        Set(ByVal value As String)
            ParseLimit(value)
            m_DateMax = If(value, "")
            Invalidate()
        End Set
    End Property

    ''' <summary>2 shows the month and day names in full; another value shows their first three letters.</summary>
    Public Property DisplayFormat() As Integer
        Get
            Return m_DisplayFormat
        End Get
        Set(ByVal value As Integer)
            m_DisplayFormat = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The part of the calendar that the Element properties below read and set: 1 the month name, 3 the
    ''' year, 4 the day names, 6 the cell of the day its ElementIndex names, 8 the text of that day.
    ''' </summary>
    Public Property Element() As Integer
        Get
            Return m_Element
        End Get
        Set(ByVal value As Integer)
            m_Element = value
        End Set
    End Property

    ''' <summary>The index within the current element: for element 6, the day of the month it marks.</summary>
    Public Property ElementIndex() As Integer
        Get
            Return Look(m_Element).Index
        End Get
        Set(ByVal value As Integer)
            Look(m_Element).Index = value
            Invalidate()
        End Set
    End Property

    ''' <summary>The text colour of the current element; Color.Empty keeps the calendar's own.</summary>
    Public Property ElementForeColor() As Color
        Get
            Return Look(m_Element).ForeColor
        End Get
        Set(ByVal value As Color)
            Look(m_Element).ForeColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>The background colour of the current element; Color.Empty keeps the calendar's own.</summary>
    Public Property ElementBackColor() As Color
        Get
            Return Look(m_Element).BackColor
        End Get
        Set(ByVal value As Color)
            Look(m_Element).BackColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>The text style of the current element: 0 plain, any other value bold.</summary>
    Public Property ElementTextStyle() As Integer
        Get
            Return Look(m_Element).TextStyle
        End Get
        Set(ByVal value As Integer)
            Look(m_Element).TextStyle = value
            Invalidate()
        End Set
    End Property

    ''' <summary>Whether the text of the current element wraps onto more lines when it is too wide.</summary>
    Public Property ElementTextWrap() As Boolean
        Get
            Return Look(m_Element).TextWrap
        End Get
        Set(ByVal value As Boolean)
            Look(m_Element).TextWrap = value
            Invalidate()
        End Set
    End Property

    ''' <summary>The name of a month, 1 = January to 12 = December; the culture's by default.</summary>
    Public Property LongMonthName(ByVal index As Integer) As String
        Get
            CheckIndex(index, 12)
            Return m_MonthNames(index)
        End Get
        Set(ByVal value As String)
            CheckIndex(index, 12)
            m_MonthNames(index) = If(value, "")
            Invalidate()
        End Set
    End Property

    ''' <summary>The name of a day of the week, 1 = Sunday to 7 = Saturday; the culture's by default.</summary>
    Public Property LongDayName(ByVal index As Integer) As String
        Get
            CheckIndex(index, 7)
            Return m_DayNames(index)
        End Get
        Set(ByVal value As String)
            CheckIndex(index, 7)
            m_DayNames(index) = If(value, "")
            Invalidate()
        End Set
    End Property

    ''' <summary>The state the designer stored for the ActiveX control; kept, the stand-in reads nothing from it.</summary>
    Public Property OcxState() As AxHost.State
        Get
            Return m_OcxState
        End Get
        Set(ByVal value As AxHost.State)
            m_OcxState = value
        End Set
    End Property

    Private Function Look(ByVal element As Integer) As ElementLook
        Dim found As ElementLook = Nothing
        If Not m_Looks.TryGetValue(element, found) Then
            found = New ElementLook()
            m_Looks.Add(element, found)
        End If
        Return found
    End Function

    Private Shared Sub CheckIndex(ByVal index As Integer, ByVal last As Integer)
        If index < 1 OrElse index > last Then Throw New ArgumentOutOfRangeException("index", index, "The index runs from 1 to " & last & ".")
    End Sub

    ''' <summary>The date a limit names; Nothing for "".</summary>
    ''' <exception cref="ArgumentException">The limit is not a date written yyyymmdd.</exception>
    Private Shared Function ParseLimit(ByVal limit As String) As Date?
        If String.IsNullOrEmpty(limit) Then Return Nothing
        Dim parsed As Date
        If Not Date.TryParseExact(limit, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
            Throw New ArgumentException("A date limit is written yyyymmdd: " & limit, "limit")
        End If
        Return parsed
    End Function

#End Region

#Region "Selection"

    ''' <summary>Selects a date and raises Change when it differs from the selected one.</summary>
    Private Sub SelectDate(ByVal value As Date)
        If value = m_Date Then Return
        m_Date = value
        Invalidate()
        RaiseEvent Change(Me, New _DfpCalendarEvents_ChangeEvent(value.Year, value.Month, value.Day))
    End Sub

    ''' <summary>Selects the date the user asked for, brought within DateMin and DateMax.</summary>
    Private Sub UserSelect(ByVal value As Date)
        Dim first As Date? = ParseLimit(m_DateMin)
        Dim last As Date? = ParseLimit(m_DateMax)
        If first.HasValue AndAlso value < first.Value Then value = first.Value
        If last.HasValue AndAlso value > last.Value Then value = last.Value
        SelectDate(value)
    End Sub

    Private Function InRange(ByVal value As Date) As Boolean
        Dim first As Date? = ParseLimit(m_DateMin)
        Dim last As Date? = ParseLimit(m_DateMax)
        Return Not (first.HasValue AndAlso value < first.Value) AndAlso Not (last.HasValue AndAlso value > last.Value)
    End Function

    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
        Select Case keyData
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                Return True
        End Select
        Return MyBase.IsInputKey(keyData)
    End Function

    ''' <summary>Arrows move the selection by a day or a week, Page Up and Page Down by a month.</summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        Select Case e.KeyData
            Case Keys.Left
                UserSelect(m_Date.AddDays(-1))
            Case Keys.Right
                UserSelect(m_Date.AddDays(1))
            Case Keys.Up
                UserSelect(m_Date.AddDays(-Weekdays))
            Case Keys.Down
                UserSelect(m_Date.AddDays(Weekdays))
            Case Keys.PageUp
                UserSelect(m_Date.AddMonths(-1))
            Case Keys.PageDown
                UserSelect(m_Date.AddMonths(1))
            Case Else
                Return
        End Select
        e.Handled = True
    End Sub

    ''' <summary>A click on a day selects it; the arrows of the title move by a month or a year.</summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Focus()
        If e.Button <> MouseButtons.Left Then Return
        Dim layout As New CalendarLayout(Me)
        If layout.MonthBack.Contains(e.Location) Then
            UserSelect(m_Date.AddMonths(-1))
        ElseIf layout.MonthForward.Contains(e.Location) Then
            UserSelect(m_Date.AddMonths(1))
        ElseIf layout.YearBack.Contains(e.Location) Then
            UserSelect(m_Date.AddYears(-1))
        ElseIf layout.YearForward.Contains(e.Location) Then
            UserSelect(m_Date.AddYears(1))
        Else
            Dim clicked As Date? = layout.DateAt(e.Location)
            If clicked.HasValue AndAlso InRange(clicked.Value) Then SelectDate(clicked.Value)
        End If
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        Invalidate()
    End Sub

#End Region

#Region "Drawing"

    ''' <summary>Where the parts of the calendar stand for its present size and month.</summary>
    Private Class CalendarLayout
        Public ReadOnly MonthTitle As Rectangle
        Public ReadOnly YearTitle As Rectangle
        Public ReadOnly MonthBack As Rectangle
        Public ReadOnly MonthForward As Rectangle
        Public ReadOnly YearBack As Rectangle
        Public ReadOnly YearForward As Rectangle
        Public ReadOnly DayNames As Rectangle
        Public ReadOnly Days As Rectangle
        ''' <summary>The date in the first cell of the grid (a day of the month or of the one before).</summary>
        Public ReadOnly FirstCell As Date
        Public ReadOnly FirstDayOfWeek As Integer
        Private ReadOnly m_Month As Date

        Public Sub New(ByVal calendar As AxfpCalendar)
            Dim area As Rectangle = calendar.ClientRectangle
            Dim titleHeight As Integer = CInt(calendar.Font.Height * 1.8)
            Dim namesHeight As Integer = CInt(calendar.Font.Height * 1.5)
            Dim monthWidth As Integer = area.Width * 2 \ 3
            MonthTitle = New Rectangle(area.X, area.Y, monthWidth, titleHeight)
            YearTitle = New Rectangle(area.X + monthWidth, area.Y, area.Width - monthWidth, titleHeight)
            MonthBack = New Rectangle(MonthTitle.X, MonthTitle.Y, titleHeight, titleHeight)
            MonthForward = New Rectangle(MonthTitle.Right - titleHeight, MonthTitle.Y, titleHeight, titleHeight)
            YearBack = New Rectangle(YearTitle.X, YearTitle.Y, titleHeight, titleHeight)
            YearForward = New Rectangle(YearTitle.Right - titleHeight, YearTitle.Y, titleHeight, titleHeight)
            DayNames = New Rectangle(area.X, area.Y + titleHeight, area.Width, namesHeight)
            Days = New Rectangle(area.X, DayNames.Bottom, area.Width, Math.Max(0, area.Bottom - DayNames.Bottom))

            m_Month = New Date(calendar.m_Date.Year, calendar.m_Date.Month, 1)
            FirstDayOfWeek = CInt(CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek)
            FirstCell = m_Month.AddDays(-((CInt(m_Month.DayOfWeek) - FirstDayOfWeek + Weekdays) Mod Weekdays))
        End Sub

        ''' <summary>The cell of a column of the day names or of the days (row -1 for the names).</summary>
        Public Function Cell(ByVal column As Integer, ByVal row As Integer) As Rectangle
            Dim left As Integer = Days.X + Days.Width * column \ Weekdays
            Dim right As Integer = Days.X + Days.Width * (column + 1) \ Weekdays
            If row < 0 Then Return New Rectangle(left, DayNames.Y, right - left, DayNames.Height)
            Dim top As Integer = Days.Y + Days.Height * row \ Weeks
            Dim bottom As Integer = Days.Y + Days.Height * (row + 1) \ Weeks
            Return New Rectangle(left, top, right - left, bottom - top)
        End Function

        ''' <summary>The day of the shown month in a cell; Nothing for the cells of other months.</summary>
        Public Function DateOf(ByVal column As Integer, ByVal row As Integer) As Date?
            Dim value As Date = FirstCell.AddDays(row * Weekdays + column)
            If value.Month <> m_Month.Month Then Return Nothing
            Return value
        End Function

        Public Function DateAt(ByVal point As Point) As Date?
            If Not Days.Contains(point) Then Return Nothing
            For row As Integer = 0 To Weeks - 1
                For column As Integer = 0 To Weekdays - 1
                    If Cell(column, row).Contains(point) Then Return DateOf(column, row)
                Next
            Next
            Return Nothing
        End Function
    End Class

    Private Function ShownName(ByVal name As String) As String
        If m_DisplayFormat = 2 OrElse name.Length <= 3 Then Return name
        Return name.Substring(0, 3)
    End Function

    Private Shared Function ColorOr(ByVal color As Color, ByVal inherited As Color) As Color
        If color.IsEmpty Then Return inherited
        Return color
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If m_Initializing Then Return
        Dim g As Graphics = e.Graphics
        Dim layout As New CalendarLayout(Me)
        Dim centered As TextFormatFlags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis

        g.Clear(BackColor)
        DrawPart(g, layout.MonthTitle, ShownName(m_MonthNames(m_Date.Month)), Look(CalendarElement.MonthTitle), SystemColors.ActiveCaption, SystemColors.ActiveCaptionText, layout.MonthBack, layout.MonthForward)
        DrawPart(g, layout.YearTitle, CStr(m_Date.Year), Look(CalendarElement.YearTitle), SystemColors.ActiveCaption, SystemColors.ActiveCaptionText, layout.YearBack, layout.YearForward)

        Dim names As ElementLook = Look(CalendarElement.DayNames)
        Using brush As New SolidBrush(ColorOr(names.BackColor, SystemColors.Control))
            g.FillRectangle(brush, layout.DayNames)
        End Using
        For column As Integer = 0 To Weekdays - 1
            Dim dayOfWeek As Integer = (layout.FirstDayOfWeek + column) Mod Weekdays
            TextRenderer.DrawText(g, ShownName(m_DayNames(dayOfWeek + 1)), Font, layout.Cell(column, -1), ColorOr(names.ForeColor, SystemColors.ControlText), centered)
        Next

        Dim marked As ElementLook = Look(CalendarElement.DaySelected)
        Dim markedText As ElementLook = Look(CalendarElement.DaySelectedText)
        Using grid As New Pen(SystemColors.ControlLight)
            For row As Integer = 0 To Weeks - 1
                For column As Integer = 0 To Weekdays - 1
                    Dim cell As Rectangle = layout.Cell(column, row)
                    g.DrawRectangle(grid, cell.X, cell.Y, cell.Width - 1, cell.Height - 1)
                    Dim day As Date? = layout.DateOf(column, row)
                    If day.HasValue Then DrawDay(g, cell, day.Value, marked, markedText)
                Next
            Next
        End Using
    End Sub

    ''' <summary>Draws the month or year part of the title with its two arrows.</summary>
    Private Sub DrawPart(ByVal g As Graphics, ByVal area As Rectangle, ByVal text As String, ByVal look As ElementLook, ByVal back As Color, ByVal fore As Color, ByVal backArrow As Rectangle, ByVal forwardArrow As Rectangle)
        Dim textColor As Color = ColorOr(look.ForeColor, fore)
        Using brush As New SolidBrush(ColorOr(look.BackColor, back))
            g.FillRectangle(brush, area)
        End Using
        Using titleFont As New Font(Font, FontStyle.Bold)
            TextRenderer.DrawText(g, text, titleFont, Rectangle.FromLTRB(backArrow.Right, area.Top, forwardArrow.Left, area.Bottom), textColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
        End Using
        Using brush As New SolidBrush(textColor)
            g.FillPolygon(brush, Arrow(backArrow, -1))
            g.FillPolygon(brush, Arrow(forwardArrow, 1))
        End Using
    End Sub

    Private Shared Function Arrow(ByVal area As Rectangle, ByVal direction As Integer) As Point()
        Dim size As Integer = Math.Max(3, area.Height \ 4)
        Dim x As Integer = area.X + area.Width \ 2
        Dim y As Integer = area.Y + area.Height \ 2
        Return New Point() {New Point(x + direction * size, y), New Point(x - direction * size, y - size), New Point(x - direction * size, y + size)}
    End Function

    ''' <summary>Draws one day: greyed outside DateMin and DateMax, framed when selected, in the look of element 6 and 8 when marked.</summary>
    Private Sub DrawDay(ByVal g As Graphics, ByVal cell As Rectangle, ByVal day As Date, ByVal marked As ElementLook, ByVal markedText As ElementLook)
        Dim isMarked As Boolean = (day.Day = marked.Index)
        Dim back As Color = BackColor
        Dim fore As Color = If(InRange(day), ForeColor, SystemColors.GrayText)
        Dim style As FontStyle = FontStyle.Regular
        Dim flags As TextFormatFlags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter

        If isMarked Then
            back = ColorOr(marked.BackColor, back)
            fore = ColorOr(markedText.ForeColor, fore)
            If markedText.TextStyle <> 0 Then style = FontStyle.Bold
            If markedText.TextWrap Then flags = flags Or TextFormatFlags.WordBreak
        End If
        Dim inner As Rectangle = Rectangle.Inflate(cell, -1, -1)
        If back <> BackColor Then
            Using brush As New SolidBrush(back)
                g.FillRectangle(brush, inner)
            End Using
        End If
        Using dayFont As New Font(Font, style)
            TextRenderer.DrawText(g, CStr(day.Day), dayFont, inner, fore, flags)
        End Using
        If day = m_Date Then
            Using frame As New Pen(SystemColors.Highlight, 2)
                g.DrawRectangle(frame, inner.X + 1, inner.Y + 1, inner.Width - 2, inner.Height - 2)
            End Using
            If Focused Then ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(inner, -3, -3))
        End If
    End Sub

#End Region

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        m_Initializing = True
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        m_Initializing = False
        Invalidate()
    End Sub
End Class
