' Stand-in for the helper functions of the VB6 compatibility library (Microsoft.VisualBasic.Compatibility.VB6),
' which is not on this machine: VB6's Format, the List and ItemData of list and combo boxes, the
' Default property of command buttons, Screen.ActiveControl and changing a font's size.
' The module's members are reached as VB6.Format as well as VB6.Support.Format.

Public Module Support

    ''' <summary>A list entry that carries, like a VB6 list item, a text and a number (ItemData).</summary>
    Private Class ItemWithData
        Public Text As String
        Public Data As Integer

        Public Sub New(ByVal Text As String, ByVal Data As Integer)
            Me.Text = Text
            Me.Data = Data
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Private Function ItemsOf(ByVal List As ListControl) As IList
        If TypeOf List Is ListBox Then Return DirectCast(List, ListBox).Items
        If TypeOf List Is ComboBox Then Return DirectCast(List, ComboBox).Items
        Throw New ArgumentException("A list box or a combo box is needed.", "List")
    End Function

    ''' <summary>
    ''' The text of the item at the index, as VB6's List(Index). An index outside the list, such as
    ''' the -1 of no selection, gives an empty string.
    ''' </summary>
    Public Function GetItemString(ByVal List As ListControl, ByVal Index As Integer) As String
        Dim items As IList = ItemsOf(List)
        If Index < 0 OrElse Index >= items.Count Then Return ""
        Dim item As Object = items(Index)
        If TypeOf item Is ItemWithData Then Return DirectCast(item, ItemWithData).Text
        Return List.GetItemText(item)
    End Function

    ''' <summary>
    ''' Changes the text of the item at the index and keeps its ItemData. The text of an item that
    ''' carries ItemData changes in place, so a list box shows it once the item is put back.
    ''' </summary>
    Public Sub SetItemString(ByVal List As ListControl, ByVal Index As Integer, ByVal Item As String)
        Dim items As IList = ItemsOf(List)
        If TypeOf items(Index) Is ItemWithData Then
            DirectCast(items(Index), ItemWithData).Text = Item
        Else
            items(Index) = Item
        End If
    End Sub

    ''' <summary>The number that the item at the index carries, as VB6's ItemData(Index); 0 when none was set.</summary>
    Public Function GetItemData(ByVal List As ListControl, ByVal Index As Integer) As Integer
        Dim item As Object = ItemsOf(List)(Index)
        If TypeOf item Is ItemWithData Then Return DirectCast(item, ItemWithData).Data
        Return 0
    End Function

    ''' <summary>Makes the item at the index carry the number, keeping its text.</summary>
    Public Sub SetItemData(ByVal List As ListControl, ByVal Index As Integer, ByVal ItemData As Integer)
        Dim items As IList = ItemsOf(List)
        If TypeOf items(Index) Is ItemWithData Then
            DirectCast(items(Index), ItemWithData).Data = ItemData
        Else
            items(Index) = New ItemWithData(List.GetItemText(items(Index)), ItemData)
        End If
    End Sub

    ''' <summary>
    ''' VB6's Default property of a command button: when set, the button is the one that Enter
    ''' presses on its form; when cleared, the form has none if it was this one.
    ''' </summary>
    Public Sub SetDefault(ByVal Button As Button, ByVal Value As Boolean)
        Dim owner As Form = Button.FindForm()
        If owner Is Nothing Then Return
        If Value Then
            owner.AcceptButton = Button
        ElseIf owner.AcceptButton Is Button Then
            owner.AcceptButton = Nothing
        End If
    End Sub

    ''' <summary>VB6's Screen.ActiveControl: the control that has the focus on the active form, Nothing when none.</summary>
    Public Function GetActiveControl() As Control
        Dim active As Form = Form.ActiveForm
        If active Is Nothing Then Return Nothing
        If active.IsMdiContainer AndAlso active.ActiveMdiChild IsNot Nothing Then active = active.ActiveMdiChild
        Return active.ActiveControl
    End Function

    ''' <summary>A copy of the font at another size in points, as setting VB6's FontSize.</summary>
    Public Function FontChangeSize(ByVal CurrentFont As Font, ByVal Size As Single) As Font
        Return New Font(CurrentFont.FontFamily, Size, CurrentFont.Style, GraphicsUnit.Point, CurrentFont.GdiCharSet, CurrentFont.GdiVerticalFont)
    End Function

    Private ReadOnly NamedFormats() As String = {"General Number", "Currency", "Fixed", "Standard", "Percent", "Scientific",
        "Yes/No", "True/False", "On/Off", "General Date", "Long Date", "Medium Date", "Short Date", "Long Time", "Medium Time", "Short Time"}

    ''' <summary>
    ''' VB6's Format. A style with @, &amp;, &lt;, &gt; or ! places text; a date, or text that reads
    ''' as a date, takes VB6's date letters (m is the minute after h or before s, n the minute, y
    ''' the day of the year, h runs to 23 unless AM/PM is given); numbers, and text that reads as a
    ''' number, are left to Microsoft.VisualBasic.Strings.Format, as are the named formats.
    ''' Text that reads as neither comes back unchanged, and Null as an empty string.
    ''' </summary>
    Public Function Format(ByVal Expression As Object, ByVal Style As String) As String
        If Expression Is Nothing OrElse IsDBNull(Expression) Then Expression = ""
        If Style Is Nothing OrElse Style = "" Then Return Strings.Format(Expression, "")
        If HasLetter(Style, "@&<>!") Then Return FormatText(CStr(Expression), Style)

        Dim value As Object = Expression
        If TypeOf value Is String Then
            If IsNumeric(value) Then
                value = CDbl(value)
            ElseIf IsDate(value) Then
                value = CDate(value)
            Else
                Return CStr(value)
            End If
        End If
        If Array.Exists(NamedFormats, Function(name) String.Equals(name, Style, StringComparison.OrdinalIgnoreCase)) Then
            Return Strings.Format(value, Style)
        End If
        If TypeOf value Is Date Then Return FormatDate(CDate(value), Style)
        ' A number given a date style is a date counted in days from 30 December 1899.
        If IsNumeric(value) AndAlso HasLetter(Style, "dwmqyhns") AndAlso Not HasLetter(Style, "0#") Then
            Return FormatDate(Date.FromOADate(CDbl(value)), Style)
        End If
        Return Strings.Format(value, Style)
    End Function

    ''' <summary>Whether the style holds one of the letters, ignoring case, outside its quoted and \ escaped literals.</summary>
    Private Function HasLetter(ByVal Style As String, ByVal Letters As String) As Boolean
        Dim quoted As Boolean = False
        Dim i As Integer = 0
        While i < Style.Length
            Dim c As Char = Style(i)
            If c = """"c Then
                quoted = Not quoted
            ElseIf Not quoted Then
                If c = "\"c Then
                    i += 1
                ElseIf Letters.IndexOf(Char.ToLowerInvariant(c)) >= 0 Then
                    Return True
                End If
            End If
            i += 1
        End While
        Return False
    End Function

    ''' <summary>
    ''' VB6's text style: @ is a character or a space, &amp; a character or nothing, &lt; and &gt;
    ''' force lower and upper case, and ! fills the placeholders from the left instead of the right.
    ''' Characters beyond the placeholders are kept, before them or, with !, after them. A second
    ''' section, after ;, is the style of an empty text.
    ''' </summary>
    Private Function FormatText(ByVal Text As String, ByVal Style As String) As String
        Dim sections() As String = Style.Split(";"c)
        If Text = "" AndAlso sections.Length > 1 Then Style = sections(1) Else Style = sections(0)

        Dim fromLeft As Boolean = False
        Dim parts As New List(Of String)           ' The literals, and the placeholders @ and &.
        Dim isSlot As New List(Of Boolean)         ' Whether each part is a placeholder.
        Dim placeholders As Integer = 0
        Dim i As Integer = 0
        While i < Style.Length
            Dim c As Char = Style(i)
            Select Case c
                Case "!"c
                    fromLeft = True
                Case "<"c
                    Text = Text.ToLower()
                Case ">"c
                    Text = Text.ToUpper()
                Case "@"c, "&"c
                    parts.Add(CStr(c))
                    isSlot.Add(True)
                    placeholders += 1
                Case "\"c
                    If i + 1 < Style.Length Then
                        i += 1
                        parts.Add(CStr(Style(i)))
                        isSlot.Add(False)
                    End If
                Case """"c
                    Dim closing As Integer = Style.IndexOf(""""c, i + 1)
                    If closing < 0 Then closing = Style.Length
                    parts.Add(Style.Substring(i + 1, closing - i - 1))
                    isSlot.Add(False)
                    i = closing
                Case Else
                    parts.Add(CStr(c))
                    isSlot.Add(False)
            End Select
            i += 1
        End While

        ' Each placeholder takes one character, from the end of the text unless ! is given; the
        ' characters left over go with the last placeholder to be filled.
        Dim filled(parts.Count - 1) As String
        Dim taken As Integer = 0
        Dim slotsLeft As Integer = placeholders
        For k As Integer = 0 To parts.Count - 1
            Dim p As Integer = If(fromLeft, k, parts.Count - 1 - k)
            If Not isSlot(p) Then
                filled(p) = parts(p)
            Else
                slotsLeft -= 1
                Dim count As Integer = If(slotsLeft = 0, Text.Length - taken, Math.Min(1, Text.Length - taken))
                If count = 0 Then
                    filled(p) = If(parts(p) = "@", " ", "")
                ElseIf fromLeft Then
                    filled(p) = Text.Substring(taken, count)
                Else
                    filled(p) = Text.Substring(Text.Length - taken - count, count)
                End If
                taken += count
            End If
        Next
        If placeholders = 0 Then Return String.Concat(filled) & Text
        Return String.Concat(filled)
    End Function

    ''' <summary>VB6's date style, letters in either case, / and : as the separators of the current culture.</summary>
    Private Function FormatDate(ByVal Value As Date, ByVal Style As String) As String
        Dim info As DateTimeFormatInfo = CultureInfo.CurrentCulture.DateTimeFormat
        Dim twelveHours As Boolean = Style.IndexOf("AM/PM", StringComparison.OrdinalIgnoreCase) >= 0 OrElse
            Style.IndexOf("A/P", StringComparison.OrdinalIgnoreCase) >= 0 OrElse Style.IndexOf("AMPM", StringComparison.OrdinalIgnoreCase) >= 0
        Dim result As New StringBuilder()
        Dim afterHour As Boolean = False
        Dim i As Integer = 0
        While i < Style.Length
            Dim c As Char = Style(i)
            Dim rest As String = Style.Substring(i)
            If rest.StartsWith("AM/PM", StringComparison.OrdinalIgnoreCase) Then
                result.Append(If(Value.Hour < 12, rest.Substring(0, 2), rest.Substring(3, 2)))
                i += 5
            ElseIf rest.StartsWith("A/P", StringComparison.OrdinalIgnoreCase) Then
                result.Append(If(Value.Hour < 12, rest(0), rest(2)))
                i += 3
            ElseIf rest.StartsWith("AMPM", StringComparison.OrdinalIgnoreCase) Then
                result.Append(If(Value.Hour < 12, info.AMDesignator, info.PMDesignator))
                i += 4
            ElseIf c = "\"c Then
                If i + 1 < Style.Length Then result.Append(Style(i + 1))
                i += 2
            ElseIf c = """"c Then
                Dim closing As Integer = Style.IndexOf(""""c, i + 1)
                If closing < 0 Then closing = Style.Length
                result.Append(Style, i + 1, closing - i - 1)
                i = closing + 1
            ElseIf c = "/"c Then
                result.Append(info.DateSeparator)
                i += 1
            ElseIf c = ":"c Then
                result.Append(info.TimeSeparator)
                i += 1
            ElseIf "dwmqyhns".IndexOf(Char.ToLowerInvariant(c)) >= 0 Then
                Dim letter As Char = Char.ToLowerInvariant(c)
                Dim run As Integer = 1
                While i + run < Style.Length AndAlso Char.ToLowerInvariant(Style(i + run)) = letter
                    run += 1
                End While
                If letter = "m"c AndAlso run <= 2 AndAlso (afterHour OrElse SecondsFollow(Style, i + run)) Then letter = "n"c
                result.Append(DatePartText(Value, letter, run, twelveHours, info))
                afterHour = (letter = "h"c)
                i += run
            Else
                result.Append(c)
                i += 1
            End If
        End While
        Return result.ToString()
    End Function

    ''' <summary>Whether the next date letter after the position is s, which makes a preceding m the minute.</summary>
    Private Function SecondsFollow(ByVal Style As String, ByVal Position As Integer) As Boolean
        For i As Integer = Position To Style.Length - 1
            Dim letter As Char = Char.ToLowerInvariant(Style(i))
            If "dwmqyhns".IndexOf(letter) >= 0 Then Return letter = "s"c
        Next
        Return False
    End Function

    ''' <summary>The text of a run of one date letter: d, w, m, q, y, h, n (minute) or s.</summary>
    Private Function DatePartText(ByVal Value As Date, ByVal Letter As Char, ByVal Run As Integer, ByVal TwelveHours As Boolean, ByVal Info As DateTimeFormatInfo) As String
        Select Case Letter
            Case "d"c
                Select Case Run
                    Case 1 : Return CStr(Value.Day)
                    Case 2 : Return Value.Day.ToString("00")
                    Case 3 : Return Info.GetAbbreviatedDayName(Value.DayOfWeek)
                    Case 4 : Return Info.GetDayName(Value.DayOfWeek)
                    Case 5 : Return Value.ToString(Info.ShortDatePattern, Info)
                    Case Else : Return Value.ToString(Info.LongDatePattern, Info)
                End Select
            Case "w"c
                If Run = 1 Then Return CStr(Weekday(Value))
                Return CStr(DatePart(DateInterval.WeekOfYear, Value))
            Case "m"c
                Select Case Run
                    Case 1 : Return CStr(Value.Month)
                    Case 2 : Return Value.Month.ToString("00")
                    Case 3 : Return Info.GetAbbreviatedMonthName(Value.Month)
                    Case Else : Return Info.GetMonthName(Value.Month)
                End Select
            Case "q"c
                Return CStr((Value.Month + 2) \ 3)
            Case "y"c
                Select Case Run
                    Case 1 : Return CStr(Value.DayOfYear)
                    Case 2 : Return (Value.Year Mod 100).ToString("00")
                    Case Else : Return Value.Year.ToString("0000")
                End Select
            Case "h"c
                Dim hour As Integer = Value.Hour
                If TwelveHours Then hour = If(hour Mod 12 = 0, 12, hour Mod 12)
                Return If(Run = 1, CStr(hour), hour.ToString("00"))
            Case "n"c
                Return If(Run = 1, CStr(Value.Minute), Value.Minute.ToString("00"))
            Case Else
                Return If(Run = 1, CStr(Value.Second), Value.Second.ToString("00"))
        End Select
    End Function
End Module
