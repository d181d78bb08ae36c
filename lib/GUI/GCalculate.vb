''' <summary>
''' The calculator of the applications: one window, shown by Show and hidden by Hide. It reckons as
''' a pocket calculator does, each operator applying to the result so far; its keys are those of
''' its buttons (digits, . + - * / =, Enter for =, Escape or C to clear, Backspace).
''' </summary>
Public Class GCalculate
    ''' <summary>
    ''' The fields are shared, so the process has one calculator, and its state lives on while the
    ''' window is hidden.
    ''' </summary>
    Private Shared m_Window As Form
    Private Shared m_Display As TextBox
    Private Shared m_Result As Double
    ''' <summary>
    ''' Nothing stands for no pending operator: the next entry then becomes the result.
    ''' </summary>
    Private Shared m_Operator As Char
    Private Shared m_Entry As String = ""

    Public Shared Sub Show()
        ' A closed window is only hidden, so a new one is built only the first time or after it
        ' was disposed.
        If m_Window Is Nothing OrElse m_Window.IsDisposed Then m_Window = NewWindow()
        m_Window.Show()
        m_Window.Activate()
    End Sub

    Public Shared Sub Hide()
        If m_Window IsNot Nothing AndAlso Not m_Window.IsDisposed Then m_Window.Hide()
    End Sub

    Private Shared Function NewWindow() As Form
        Dim window As New Form With {.Text = New GUIGlobal().GU.Translator.FindMessage(5, 2), .FormBorderStyle = FormBorderStyle.FixedToolWindow,
                                     .ClientSize = New Size(200, 245), .StartPosition = FormStartPosition.CenterScreen, .TopMost = True, .KeyPreview = True}
        m_Display = New TextBox With {.ReadOnly = True, .TextAlign = HorizontalAlignment.Right, .Location = New Point(5, 5), .Width = 190, .TabStop = False}
        window.Controls.Add(m_Display)
        ' The string gives both the buttons to build and the keys that are accepted.
        Dim keys As String = "C789/456*123-0.=+"
        For i As Integer = 0 To keys.Length - 1
            Dim key As Char = keys(i)
            ' C takes the whole first row. The other keys go four to a row from position 4: '7' (i
            ' = 1) lands at column 0 of row 1, '+' (i = 16) at position 19, column 3 of row 4.
            Dim position As Integer = If(i = 0, 0, i + 3)
            Dim button As New Button With {.Text = key, .Size = New Size(45, 40), .Location = New Point(5 + (position Mod 4) * 48, 32 + (position \ 4) * 42), .TabStop = False}
            If i = 0 Then button.Width = 190
            ' The key is declared inside the loop, so each handler keeps its own character.
            AddHandler button.Click, Sub() Press(key)
            window.Controls.Add(button)
        Next
        AddHandler window.KeyPress, Sub(sender As Object, e As KeyPressEventArgs)
                                        ' Upper case lets a lower-case c clear too.
                                        Dim key As Char = Char.ToUpper(e.KeyChar)
                                        If key = ControlChars.Cr Then key = "="c
                                        If key = ChrW(27) Then key = "C"c
                                        If key = ControlChars.Back Then
                                            If m_Entry <> "" Then m_Entry = m_Entry.Substring(0, m_Entry.Length - 1)
                                            m_Display.Text = m_Entry
                                        ElseIf keys.Contains(key) Then
                                            Press(key)
                                        End If
                                        e.Handled = True
                                    End Sub
        AddHandler window.FormClosing, Sub(sender As Object, e As FormClosingEventArgs)
                                           ' Only a close by the user is turned into a hide; other
                                           ' closes go through.
                                           If e.CloseReason = CloseReason.UserClosing Then
                                               e.Cancel = True
                                               window.Hide()
                                           End If
                                       End Sub
        ' Clearing here resets the shared state left by an earlier window and shows 0 in the new
        ' display.
        Press("C"c)
        Return window
    End Function

    Private Shared Sub Press(ByVal Key As Char)
        Select Case Key
            Case "C"c
                m_Result = 0
                m_Operator = Nothing
                m_Entry = ""
                m_Display.Text = "0"
            Case "+"c, "-"c, "*"c, "/"c, "="c
                ' An operator with no entry only replaces the pending one: 5 + * 2 = gives 10.
                If m_Entry <> "" Then
                    Dim value As Double = Double.Parse(m_Entry, Globalization.CultureInfo.InvariantCulture)
                    ' The operators apply left to right: 2 + 3 * 4 = gives 2, then 5, then 20.
                    Select Case m_Operator
                        Case "+"c : m_Result += value
                        Case "-"c : m_Result -= value
                        Case "*"c : m_Result *= value
                        Case "/"c : m_Result /= value
                        Case Else : m_Result = value
                    End Select
                    m_Entry = ""
                    m_Display.Text = m_Result.ToString(Globalization.CultureInfo.InvariantCulture)
                End If
                ' After = no operator is pending, so the next number starts a new result.
                m_Operator = If(Key = "="c, Nothing, Key)
            Case "."c
                ' A second point is ignored, and a leading point becomes "0.".
                If Not m_Entry.Contains(".") Then m_Entry = If(m_Entry = "", "0.", m_Entry & ".")
                m_Display.Text = m_Entry
            Case Else
                m_Entry &= Key
                m_Display.Text = m_Entry
        End Select
    End Sub
End Class
