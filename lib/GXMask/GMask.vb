''' <summary>
''' A masked input field. The mask is written the VB6 way: # a digit, 9 a digit or nothing, ? a
''' letter, A/a a letter or digit, &amp;/C any character, &gt; and &lt; change the case, \ takes the
''' next character as it is; every other character, the separators / : . , included, stands as
''' written. With no mask the field is a plain text field of at most MaxLength characters (0: no
''' limit). Each change of the text raises Change.
''' </summary>
Public Class GMask
    Inherits MaskedTextBox
    Implements ISupportInitialize

    Private m_Mask As String
    Private m_PromptInclude As Boolean
    Private m_UpperLower As Boolean = True
    Private m_MaxLength As Integer
    Private m_Initializing As Boolean

    Public Event Change As EventHandler

    Public Sub New()
        MyBase.TextMaskFormat = MaskFormat.IncludeLiterals
    End Sub

    ''' <summary>The mask in VB6 form; Nothing or "" for none.</summary>
    Public Shadows Property Mask() As String
        Get
            Return m_Mask
        End Get
        Set(ByVal value As String)
            m_Mask = value
            MyBase.Mask = ToDotNetMask(value)
        End Set
    End Property

    ''' <summary>Most characters of the field when it has no mask; 0: no limit.</summary>
    Public Shadows Property MaxLength() As Integer
        Get
            Return m_MaxLength
        End Get
        Set(ByVal value As Integer)
            m_MaxLength = value
            CutToMaxLength()
        End Set
    End Property

    ''' <summary>True: Text holds the prompt character _ in the positions not typed yet.</summary>
    Public Property PromptInclude() As Boolean
        Get
            Return m_PromptInclude
        End Get
        Set(ByVal value As Boolean)
            m_PromptInclude = value
            MyBase.TextMaskFormat = If(value, MaskFormat.IncludePromptAndLiterals, MaskFormat.IncludeLiterals)
        End Set
    End Property

    ''' <summary>The character shown instead of each typed one; Nothing or "" shows the text.</summary>
    Public Shadows Property PasswordChar() As String
        Get
            Return If(MyBase.PasswordChar = ControlChars.NullChar, "", CStr(MyBase.PasswordChar))
        End Get
        Set(ByVal value As String)
            MyBase.PasswordChar = If(String.IsNullOrEmpty(value), ControlChars.NullChar, value(0))
        End Set
    End Property

    ''' <summary>False: what is typed is put in capitals (codes); True: the case is kept.</summary>
    Public Property UpperLower() As Boolean
        Get
            Return m_UpperLower
        End Get
        Set(ByVal value As Boolean)
            m_UpperLower = value
            If Not value Then ToUpperText()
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

    Public Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal value As Boolean)
            Font = New Font(Font, If(value, Font.Style Or FontStyle.Bold, Font.Style And Not FontStyle.Bold))
        End Set
    End Property

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        If CutToMaxLength() Then Return
        If Not m_UpperLower AndAlso ToUpperText() Then Return
        MyBase.OnTextChanged(e)
        If Not m_Initializing Then RaiseEvent Change(Me, EventArgs.Empty)
    End Sub

    ''' <summary>Cuts a text without mask to MaxLength; True when it had to change (a new change follows).</summary>
    Private Function CutToMaxLength() As Boolean
        If m_MaxLength <= 0 OrElse Not String.IsNullOrEmpty(m_Mask) OrElse MyBase.Text.Length <= m_MaxLength Then Return False
        MyBase.Text = MyBase.Text.Substring(0, m_MaxLength)
        SelectionStart = m_MaxLength
        Return True
    End Function

    ''' <summary>Puts the text in capitals; True when it had to change (a new change follows).</summary>
    Private Function ToUpperText() As Boolean
        Dim shown As String = MyBase.Text
        If shown = shown.ToUpper() Then Return False
        Dim caret As Integer = SelectionStart
        MyBase.Text = shown.ToUpper()
        SelectionStart = caret
        Return True
    End Function

    Private Shared Function ToDotNetMask(ByVal Vb6Mask As String) As String
        If String.IsNullOrEmpty(Vb6Mask) Then Return ""
        Dim result As New System.Text.StringBuilder()
        Dim i As Integer = 0
        While i < Vb6Mask.Length
            Dim c As Char = Vb6Mask(i)
            Select Case c
                Case "#"c
                    result.Append("0"c)
                Case "9"c, "?"c, "A"c, "a"c, "&"c, "C"c, ">"c, "<"c
                    result.Append(c)
                Case "\"c
                    i += 1
                    If i < Vb6Mask.Length Then result.Append("\"c).Append(Vb6Mask(i))
                Case Else
                    ' Literal in VB6; escaped so that no character takes a .NET meaning
                    ' (0 L $ | and the culture's separators / : . ,).
                    result.Append("\"c).Append(c)
            End Select
            i += 1
        End While
        Return result.ToString()
    End Function

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        m_Initializing = True
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        m_Initializing = False
    End Sub
End Class
