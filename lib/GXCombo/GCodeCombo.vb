''' <summary>
''' A code field with a drop-down list of rows and, beside it (VisibleText), the text of the row
''' whose code is in the field. The field takes TextProportion of the width. The code is typed
''' (under Mask, at most MaxLength characters, in capitals unless UpperLower) or picked from the
''' list, which shows each row's text. Text is the code in the field; its row is the one picked
''' in the list or else the first one whose code equals it, case aside, and none when no code
''' equals it. Each change of the code raises Change. With Tabul, Enter moves the focus to the next control as Tab does. GCombo and
''' GXComboBox.GComboBox fill the list.
''' </summary>
Public MustInherit Class GCodeCombo
    Inherits UserControl
    Implements ISupportInitialize

    ''' <summary>One row of the list: its code, its text and what it was made from.</summary>
    Protected Class GRow
        Public ReadOnly Code As String
        Public ReadOnly Label As String
        Public ReadOnly Item As Object

        Public Sub New(ByVal Code As String, ByVal Label As String, ByVal Item As Object)
            Me.Code = Code
            Me.Label = Label
            Me.Item = Item
        End Sub

        ''' <summary>The code, which the field takes when the row is picked.</summary>
        Public Overrides Function ToString() As String
            Return Code
        End Function
    End Class

    Private WithEvents m_Code As New ComboBox()
    Private ReadOnly m_Label As New Label()
    Private ReadOnly m_Rows As New List(Of GRow)
    Private m_Row As GRow
    Private m_Mask As String
    Private m_UpperLower As Boolean = True
    Private m_Tabul As Boolean
    Private m_TextProportion As Double = 0.3
    Private m_VisibleText As Boolean = True
    Private m_Initializing As Boolean
    Private m_Filling As Boolean

    Public Event Change As EventHandler
    Private m_Changing As Boolean

    ''' <summary>
    ''' Raises Change, once: a Change handler that gives the combo its value again is not called
    ''' back by it.
    ''' </summary>
    Protected Sub RaiseChange()
        If m_Initializing OrElse m_Changing Then Return
        m_Changing = True
        Try
            RaiseEvent Change(Me, EventArgs.Empty)
        Finally
            m_Changing = False
        End Try
    End Sub

    Public Sub New()
        m_Code.DropDownStyle = ComboBoxStyle.DropDown
        m_Code.DrawMode = DrawMode.OwnerDrawFixed
        m_Label.TextAlign = ContentAlignment.MiddleLeft
        m_Label.AutoEllipsis = True
        Controls.Add(m_Code)
        Controls.Add(m_Label)
    End Sub

    ''' <summary>The code in the field.</summary>
    Public Overrides Property Text() As String
        Get
            Return m_Code.Text
        End Get
        Set(ByVal value As String)
            m_Code.Text = If(value, "")
        End Set
    End Property

    ''' <summary>The index of the row the code names; -1 for none. Setting it puts that row's code in the field.</summary>
    Public Property SelectedIndex() As Integer
        Get
            Return If(m_Row Is Nothing, -1, m_Rows.IndexOf(m_Row))
        End Get
        Set(ByVal value As Integer)
            If value >= 0 AndAlso value < m_Rows.Count Then
                m_Code.SelectedIndex = value
            Else
                m_Code.SelectedIndex = -1
                Text = ""
            End If
        End Set
    End Property

    ''' <summary>The mask of the code in VB6 form (# 9 digit, ? letter, A a letter or digit, &amp; C any); Nothing for none.</summary>
    Public Property Mask() As String
        Get
            Return m_Mask
        End Get
        Set(ByVal value As String)
            m_Mask = value
        End Set
    End Property

    ''' <summary>Most characters of the code; 0: no limit.</summary>
    Public Property MaxLength() As Short
        Get
            Return CShort(m_Code.MaxLength)
        End Get
        Set(ByVal value As Short)
            m_Code.MaxLength = value
        End Set
    End Property

    ''' <summary>False: the code is put in capitals; True: its case is kept.</summary>
    Public Property UpperLower() As Boolean
        Get
            Return m_UpperLower
        End Get
        Set(ByVal value As Boolean)
            m_UpperLower = value
        End Set
    End Property

    ''' <summary>Whether Enter in the field moves the focus to the next control.</summary>
    Public Property Tabul() As Boolean
        Get
            Return m_Tabul
        End Get
        Set(ByVal value As Boolean)
            m_Tabul = value
        End Set
    End Property

    ''' <summary>The share of the width taken by the code field when the text is shown beside it.</summary>
    Public Property TextProportion() As Double
        Get
            Return m_TextProportion
        End Get
        Set(ByVal value As Double)
            m_TextProportion = value
            PerformLayout()
        End Set
    End Property

    ''' <summary>Whether the text of the row is shown beside the code.</summary>
    Public Property VisibleText() As Boolean
        Get
            Return m_VisibleText
        End Get
        Set(ByVal value As Boolean)
            m_VisibleText = value
            PerformLayout()
        End Set
    End Property

    ''' <summary>Whether the control takes input.</summary>
    Public Property GEnabled() As Boolean
        Get
            Return Enabled
        End Get
        Set(ByVal value As Boolean)
            Enabled = value
        End Set
    End Property

    Public Property FontSize() As Short
        Get
            Return CShort(Math.Round(Font.Size))
        End Get
        Set(ByVal value As Short)
            Font = New Font(Font.FontFamily, value, Font.Style, Font.Unit)
        End Set
    End Property

    ''' <summary>The row the code names; Nothing for none.</summary>
    Protected ReadOnly Property SelectedRow() As GRow
        Get
            Return m_Row
        End Get
    End Property

    ''' <summary>Replaces the rows of the list; the code in the field stays and is looked up again.</summary>
    Protected Sub SetRows(ByVal Rows As IEnumerable(Of GRow))
        Dim code As String = m_Code.Text
        m_Filling = True
        m_Rows.Clear()
        m_Rows.AddRange(Rows)
        m_Code.BeginUpdate()
        m_Code.Items.Clear()
        m_Code.Items.AddRange(m_Rows.ToArray())
        m_Code.EndUpdate()
        ' Emptying the list may empty the field.
        If m_Code.Text <> code Then m_Code.Text = code
        m_Filling = False
        FindRow()
    End Sub

    ''' <summary>Called when the code comes to name another row, or none.</summary>
    Protected Overridable Sub OnSelectedRowChanged()
    End Sub

    ''' <summary>
    ''' Looks up the row of the code: the row picked in the list if it has this code, else the
    ''' first row with it. True when it is another row than before.
    ''' </summary>
    Private Function FindRow() As Boolean
        Dim code As String = m_Code.Text
        Dim row As GRow = Nothing
        If m_Code.SelectedIndex >= 0 AndAlso m_Code.SelectedIndex < m_Rows.Count Then row = m_Rows(m_Code.SelectedIndex)
        If row Is Nothing OrElse Not String.Equals(row.Code, code, StringComparison.OrdinalIgnoreCase) Then
            row = m_Rows.FirstOrDefault(Function(r) String.Equals(r.Code, code, StringComparison.OrdinalIgnoreCase))
        End If
        m_Label.Text = If(row Is Nothing, "", row.Label)
        If row Is m_Row Then Return False
        m_Row = row
        Return True
    End Function

    Private Sub m_Code_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_Code.TextChanged
        If m_Filling Then Return
        If Not m_UpperLower AndAlso m_Code.Text <> m_Code.Text.ToUpper() Then
            Dim caret As Integer = m_Code.SelectionStart
            m_Code.Text = m_Code.Text.ToUpper()
            m_Code.SelectionStart = caret
            Return
        End If
        Dim rowChanged As Boolean = FindRow()
        If m_Initializing Then Return
        RaiseChange()
        If rowChanged Then OnSelectedRowChanged()
    End Sub

    ''' <summary>A row picked in the list whose code is already in the field changes the row alone.</summary>
    Private Sub m_Code_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_Code.SelectedIndexChanged
        If Not m_Filling AndAlso FindRow() AndAlso Not m_Initializing Then OnSelectedRowChanged()
    End Sub

    Private Sub m_Code_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles m_Code.KeyPress
        If String.IsNullOrEmpty(m_Mask) OrElse Char.IsControl(e.KeyChar) Then Return
        Dim position As Integer = m_Code.SelectionStart
        e.Handled = position >= m_Mask.Length OrElse Not FitsMask(m_Mask(position), e.KeyChar)
    End Sub

    Private Shared Function FitsMask(ByVal MaskChar As Char, ByVal Typed As Char) As Boolean
        Select Case MaskChar
            Case "#"c, "9"c
                Return Char.IsDigit(Typed)
            Case "?"c
                Return Char.IsLetter(Typed)
            Case "A"c, "a"c
                Return Char.IsLetterOrDigit(Typed)
            Case "&"c, "C"c
                Return True
            Case Else
                Return Typed = MaskChar
        End Select
    End Function

    Private Sub m_Code_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_Code.KeyDown
        Dim form As Form = FindForm()
        If m_Tabul AndAlso e.KeyCode = Keys.Enter AndAlso Not m_Code.DroppedDown AndAlso form IsNot Nothing Then
            e.SuppressKeyPress = True
            form.SelectNextControl(Me, Not e.Shift, True, True, True)
        End If
    End Sub

    Private Sub m_Code_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs) Handles m_Code.DrawItem
        e.DrawBackground()
        If e.Index >= 0 AndAlso e.Index < m_Rows.Count Then
            Dim row As GRow = m_Rows(e.Index)
            TextRenderer.DrawText(e.Graphics, If(String.IsNullOrEmpty(row.Label), row.Code, row.Label), e.Font, e.Bounds, e.ForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
        End If
        e.DrawFocusRectangle()
    End Sub

    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
        MyBase.OnLayout(e)
        Dim codeWidth As Integer = Width
        If m_VisibleText AndAlso m_TextProportion > 0 AndAlso m_TextProportion < 1 Then codeWidth = CInt(Width * m_TextProportion)
        m_Code.SetBounds(0, 0, codeWidth, m_Code.Height)
        m_Code.DropDownWidth = Math.Max(Width, 1)
        m_Label.Visible = m_VisibleText AndAlso codeWidth < Width
        m_Label.SetBounds(codeWidth + 3, 0, Math.Max(Width - codeWidth - 3, 0), m_Code.Height)
    End Sub

    Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
        MyBase.OnBackColorChanged(e)
        m_Code.BackColor = BackColor
    End Sub

    Protected Overrides Sub OnForeColorChanged(ByVal e As EventArgs)
        MyBase.OnForeColorChanged(e)
        m_Code.ForeColor = ForeColor
    End Sub

    Protected Overrides Sub OnTabStopChanged(ByVal e As EventArgs)
        MyBase.OnTabStopChanged(e)
        m_Code.TabStop = TabStop
    End Sub

    ''' <summary>The focus given to the control goes to the code field.</summary>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        m_Code.Focus()
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        m_Initializing = True
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        m_Initializing = False
    End Sub
End Class
