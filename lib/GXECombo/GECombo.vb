''' <summary>
''' A drop-down list of the messages of one domain of a message file (DatabaseName): an INI file
''' whose sections are the domain numbers and whose keys are the message numbers. Each entry
''' shows a message; BoundText is its number, "" when none is chosen. With EmptyAllowed the list
''' begins with an empty entry. Each change of the chosen entry raises Change.
''' </summary>
Public Class GECombo
    Inherits ComboBox
    Implements ISupportInitialize

    ''' <summary>An entry: a message number and its text.</summary>
    Private Class GEntry
        Public ReadOnly Number As String
        Public ReadOnly Text As String

        Public Sub New(ByVal Number As String, ByVal Text As String)
            Me.Number = Number
            Me.Text = Text
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Private m_DatabaseName As String
    Private m_Language As String
    Private m_Domain As String
    Private m_EmptyAllowed As Boolean
    Private m_Filling As Boolean
    Private m_Initializing As Boolean

    Public Event Change As EventHandler

    Public Sub New()
        DropDownStyle = ComboBoxStyle.DropDownList
    End Sub

    ''' <summary>The message file the entries are read from.</summary>
    Public Property DatabaseName() As String
        Get
            Return m_DatabaseName
        End Get
        Set(ByVal value As String)
            m_DatabaseName = value
            Fill()
        End Set
    End Property

    ''' <summary>
    ''' The language of the texts. A message file holds one language, so the file named by
    ''' DatabaseName is the one of this language.
    ''' </summary>
    Public Property Language() As String
        Get
            Return m_Language
        End Get
        Set(ByVal value As String)
            m_Language = value
        End Set
    End Property

    ''' <summary>The domain (section of the message file) whose messages are listed.</summary>
    Public Property Domain() As String
        Get
            Return m_Domain
        End Get
        Set(ByVal value As String)
            m_Domain = value
            Fill()
        End Set
    End Property

    ''' <summary>Whether the list begins with an empty entry.</summary>
    Public Property EmptyAllowed() As Boolean
        Get
            Return m_EmptyAllowed
        End Get
        Set(ByVal value As Boolean)
            m_EmptyAllowed = value
            Fill()
        End Set
    End Property

    ''' <summary>
    ''' The number of the chosen message; "" when none is chosen. A number not in the list chooses
    ''' none. Setting a listed number already chosen raises Change again, as the data-bound combo does.
    ''' </summary>
    Public Property BoundText() As String
        Get
            Dim entry As GEntry = TryCast(SelectedItem, GEntry)
            Return If(entry Is Nothing, "", entry.Number)
        End Get
        Set(ByVal value As String)
            Dim index As Integer = IndexOf(value)
            If index = SelectedIndex AndAlso index >= 0 AndAlso Not m_Initializing Then RaiseEvent Change(Me, EventArgs.Empty) Else SelectedIndex = index
        End Set
    End Property

    ''' <summary>Whether the list takes input.</summary>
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

    Private Function IndexOf(ByVal Number As String) As Integer
        Number = If(Number, "").Trim()
        For i As Integer = 0 To Items.Count - 1
            If DirectCast(Items(i), GEntry).Number = Number Then Return i
        Next
        Return -1
    End Function

    ''' <summary>Reads the entries of the domain again; the chosen number stays chosen if it is still listed.</summary>
    Private Sub Fill()
        Dim chosen As String = BoundText
        m_Filling = True
        BeginUpdate()
        Items.Clear()
        If m_EmptyAllowed Then Items.Add(New GEntry("", ""))
        Items.AddRange(ReadDomain().ToArray())
        EndUpdate()
        SelectedIndex = If(chosen = "", -1, IndexOf(chosen))
        m_Filling = False
    End Sub

    ''' <summary>The messages of the section [Domain] of the message file, in the order of the file.</summary>
    Private Function ReadDomain() As List(Of GEntry)
        Dim entries As New List(Of GEntry)
        If String.IsNullOrEmpty(m_DatabaseName) OrElse String.IsNullOrEmpty(m_Domain) OrElse Not File.Exists(m_DatabaseName) Then Return entries
        Dim section As String = ""
        For Each line As String In File.ReadAllLines(m_DatabaseName, System.Text.Encoding.UTF8)
            Dim text As String = line.Trim()
            If text.StartsWith("[") AndAlso text.EndsWith("]") Then
                section = text.Substring(1, text.Length - 2).Trim()
            ElseIf section = m_Domain.Trim() AndAlso text.Contains("=") Then
                entries.Add(New GEntry(text.Substring(0, text.IndexOf("=")).Trim(), text.Substring(text.IndexOf("=") + 1)))
            End If
        Next
        Return entries
    End Function

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        If Not m_Filling AndAlso Not m_Initializing Then RaiseEvent Change(Me, EventArgs.Empty)
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        m_Initializing = True
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        m_Initializing = False
    End Sub
End Class
