''' <summary>
''' A numeric input field. It takes digits, one decimal separator (typed . or , becomes the
''' separator of the current culture) and, when Negative is set, a leading minus sign. Text is the
''' number as typed; while the field does not have the focus it shows the number formatted with
''' ViewFormat (a Format string, e.g. "##0.00 \%"). Each change of the text raises Change, whose
''' handler may change the text through ChangeEventArgs.Text. A field that does not allow the
''' empty value (GAllowEmpty False) gets 0 when it is left empty.
''' </summary>
Public Class GNumeric
    Inherits TextBox
    Implements ISupportInitialize

    ''' <summary>The text after a change; a handler that sets it replaces the text of the field.</summary>
    Public Class ChangeEventArgs
        Inherits EventArgs

        Public Property Text As String

        Public Sub New(ByVal Text As String)
            Me.Text = Text
        End Sub
    End Class

    Private m_Value As String = ""
    Private m_ViewFormat As String = ""
    Private m_Negative As Boolean
    Private m_AllowEmpty As Boolean = True
    Private m_Showing As Boolean
    Private m_Initializing As Boolean

    Public Event Change(ByVal sender As Object, ByVal e As ChangeEventArgs)

    ''' <summary>
    ''' The number as typed or set ("" when empty). It shadows the text of the box, which holds
    ''' what is shown.
    ''' </summary>
    Public Shadows Property Text() As String
        Get
            Return m_Value
        End Get
        Set(ByVal value As String)
            value = If(value, "").Trim()
            If value = m_Value Then Return
            m_Value = value
            ShowNumber(Focused)
            OnValueChanged()
        End Set
    End Property

    ''' <summary>Whether a negative number may be typed.</summary>
    Public Property Negative() As Boolean
        Get
            Return m_Negative
        End Get
        Set(ByVal value As Boolean)
            m_Negative = value
        End Set
    End Property

    ''' <summary>The Format string the number is shown with while the field does not have the focus; "" shows it as typed.</summary>
    Public Property ViewFormat() As String
        Get
            Return m_ViewFormat
        End Get
        Set(ByVal value As String)
            m_ViewFormat = If(value, "")
            ShowNumber(Focused)
        End Set
    End Property

    ''' <summary>Whether the field may be left empty; False puts 0 in it when it is left empty.</summary>
    Public Property GAllowEmpty() As Boolean
        Get
            Return m_AllowEmpty
        End Get
        Set(ByVal value As Boolean)
            m_AllowEmpty = value
        End Set
    End Property

    ''' <summary>Whether the field takes input.</summary>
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

    ''' <summary>Puts the number in the box: as typed while editing, else formatted with ViewFormat.</summary>
    Private Sub ShowNumber(ByVal Editing As Boolean)
        Dim shown As String = m_Value
        If Not Editing AndAlso m_ViewFormat <> "" AndAlso m_Value <> "" AndAlso m_Value <> "-" Then
            shown = Format(Val(m_Value.Replace(",", ".")), m_ViewFormat)
        End If
        If MyBase.Text = shown Then Return
        m_Showing = True
        MyBase.Text = shown
        SelectionStart = shown.Length
        m_Showing = False
    End Sub

    ''' <summary>Raises Change; a text given back by the handler replaces the text.</summary>
    Private Sub OnValueChanged()
        If m_Initializing Then Return
        Dim args As New ChangeEventArgs(m_Value)
        RaiseEvent Change(Me, args)
        If args.Text <> m_Value Then Text = args.Text
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        If m_Showing Then Return
        ' Typed by the user.
        m_Value = MyBase.Text
        OnValueChanged()
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        If e.Handled OrElse Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar) Then Return
        Dim rest As String = MyBase.Text.Remove(SelectionStart, SelectionLength)
        Dim separator As String = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        If (e.KeyChar = "."c OrElse e.KeyChar = ","c) AndAlso Not rest.Contains(separator) Then
            ' Typed in place of the key so that the culture's separator is used.
            e.Handled = True
            SelectedText = separator
        ElseIf e.KeyChar = "-"c AndAlso m_Negative AndAlso SelectionStart = 0 AndAlso Not rest.StartsWith("-") Then
            Return
        Else
            e.Handled = True
        End If
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        ShowNumber(True)
        SelectAll()
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        If Not m_AllowEmpty AndAlso (m_Value = "" OrElse m_Value = "-") Then Text = "0"
        ShowNumber(False)
        MyBase.OnLeave(e)
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        m_Initializing = True
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        m_Initializing = False
        ' The text that the form set as it loaded raises Change once, as each change does.
        OnValueChanged()
    End Sub
End Class
