''' <summary>An INI file: [Section] lines followed by Key=Value lines; names ignore case.</summary>
Public Class GConfig
    ''' <summary>
    ''' Without Init the file name stays Nothing, so reads find nothing and every write returns
    ''' False, as Save fails on the missing name.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal FileName As String)
        Init(FileName)
    End Sub

    ''' <summary>
    ''' Each call rereads or rewrites the whole file under this name; nothing is kept in memory
    ''' between calls.
    ''' </summary>
    Private m_FileName As String

    ''' <summary>
    ''' Whether the caller reads many keys in a row. Kept for the callers that set it; the file is
    ''' read again at every call either way.
    ''' </summary>
    Public Property bUseOpenFile As Boolean

    Public Sub Init(ByVal FileName As String)
        m_FileName = SqlEngine.OnDisk(FileName)
    End Sub

    ''' <summary>The file's lines; none when it is missing.</summary>
    Private Function ReadLines() As List(Of String)
        ' A missing file reads as no lines, so reads return False and the first write creates the
        ' file.
        If m_FileName Is Nothing OrElse Not File.Exists(m_FileName) Then Return New List(Of String)
        Return File.ReadAllLines(m_FileName).ToList()
    End Function

    Private Shared Function SectionName(ByVal Line As String) As String
        Dim text As String = Line.Trim()
        ' Brackets and the spaces inside them are dropped: " [ Main ] " gives "Main". A
        ' non-Nothing result is how callers tell a header from a key line.
        If text.StartsWith("[") AndAlso text.EndsWith("]") Then Return text.Substring(1, text.Length - 2).Trim()
        Return Nothing
    End Function

    ''' <summary>The keys and values of a section, in file order; Nothing when it is not there.</summary>
    Private Function SectionEntries(ByVal Section As String) As List(Of KeyValuePair(Of String, String))
        Dim entries As List(Of KeyValuePair(Of String, String)) = Nothing
        For Each line As String In ReadLines()
            Dim name As String = SectionName(line)
            If name IsNot Nothing Then
                ' Reading stops at the next header, so only the first section of a name is read
                ' and a later repeat of that name is ignored.
                If entries IsNot Nothing Then Exit For
                If String.Equals(name, Section, StringComparison.OrdinalIgnoreCase) Then entries = New List(Of KeyValuePair(Of String, String))
            ElseIf entries IsNot Nothing AndAlso line.Contains("=") AndAlso Not line.TrimStart().StartsWith(";") Then
                entries.Add(New KeyValuePair(Of String, String)(line.Substring(0, line.IndexOf("=")).Trim(), line.Substring(line.IndexOf("=") + 1).Trim()))
            End If
        Next
        ' An empty section gives an empty list rather than Nothing, so ReadSection returns True
        ' with Size 0.
        Return entries
    End Function

    ''' <summary>Reads a key; False, with Value set to Default, when the file or key is missing.</summary>
    Public Function ReadString(ByVal Section As String, ByVal Key As String, ByVal [Default] As String, ByRef Value As String, Optional ByVal ShowError As Boolean = True) As Boolean
        Value = [Default]
        Dim entries As List(Of KeyValuePair(Of String, String)) = SectionEntries(Section)
        If entries Is Nothing Then Return False
        For Each entry As KeyValuePair(Of String, String) In entries
            ' When a key appears twice, the first one wins.
            If String.Equals(entry.Key, Key, StringComparison.OrdinalIgnoreCase) Then
                Value = entry.Value
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>Reads a key through a conversion; False, with Value set to Default, when missing or wrong.</summary>
    Private Function ReadValue(Of T)(ByVal Section As String, ByVal Key As String, ByVal [Default] As T, ByRef Value As T, ByVal Convert As Func(Of String, T)) As Boolean
        Dim text As String = ""
        Value = [Default]
        ' A missing key returns False here before any conversion, so Value keeps Default.
        If Not ReadString(Section, Key, "", text) Then Return False
        Try
            Value = Convert(text)
            Return True
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            Value = [Default]
            Return False
        End Try
    End Function

    Public Function ReadLong(ByVal Section As String, ByVal Key As String, ByVal [Default] As Integer, ByRef Value As Integer) As Boolean
        ' The text is parsed as an Integer, so "3000000000" raises OverflowException and returns
        ' False with Default.
        Return ReadValue(Section, Key, [Default], Value, Function(text) Integer.Parse(text, Globalization.CultureInfo.InvariantCulture))
    End Function

    Public Function ReadInteger(ByVal Section As String, ByVal Key As String, ByVal [Default] As Integer, ByRef Value As Integer) As Boolean
        Return ReadLong(Section, Key, [Default], Value)
    End Function

    ''' <summary>Reads True/False, or a number (0 is False).</summary>
    Public Function ReadBoolean(ByVal Section As String, ByVal Key As String, ByVal [Default] As Boolean, ByRef Value As Boolean) As Boolean
        ' CBool takes "True"/"False" in any case and numbers: "0" gives False and "2" gives True.
        ' "yes" raises InvalidCastException and yields Default.
        Return ReadValue(Section, Key, [Default], Value, Function(text) CBool(text))
    End Function

    ''' <summary>Reads a date written yyyy-MM-dd HH:mm:ss.</summary>
    Public Function ReadDate(ByVal Section As String, ByVal Key As String, ByVal [Default] As Date, ByRef Value As Date) As Boolean
        ' Invariant parsing reads back what WriteDate writes, whatever the machine's culture.
        Return ReadValue(Section, Key, [Default], Value, Function(text) Date.Parse(text, Globalization.CultureInfo.InvariantCulture))
    End Function

    Public Function ReadDate(ByVal Section As String, ByVal Key As String, ByRef Value As Date) As Boolean
        Return ReadDate(Section, Key, Date.MinValue, Value)
    End Function

    ''' <summary>The keys and values of a section; False when it is not there.</summary>
    Public Function ReadSection(ByVal Section As String, ByRef Size As Short, ByRef Keys() As String, ByRef Values() As String) As Boolean
        Dim entries As List(Of KeyValuePair(Of String, String)) = SectionEntries(Section)
        If entries Is Nothing Then Return False
        Size = CShort(entries.Count)
        Keys = entries.Select(Function(e) e.Key).ToArray()
        Values = entries.Select(Function(e) e.Value).ToArray()
        Return True
    End Function

    ''' <summary>Writes a key, adding its section or itself when they are missing.</summary>
    Public Function WriteString(ByVal Section As String, ByVal Key As String, ByVal Value As String) As Boolean
        ' Example: for "[A]", "x=1", "", "[B]", writing A/k finds no k and inserts "k=v" after
        ' "x=1", before the blank line.
        Dim lines As List(Of String) = ReadLines()
        Dim inSection As Boolean = False
        Dim sectionEnd As Integer = -1
        For i As Integer = 0 To lines.Count - 1
            Dim name As String = SectionName(lines(i))
            If name IsNot Nothing Then
                If inSection Then Exit For
                inSection = String.Equals(name, Section, StringComparison.OrdinalIgnoreCase)
                ' The insert point starts just after the header, so a section with no keys gets
                ' its new key first.
                If inSection Then sectionEnd = i + 1
            ElseIf inSection Then
                ' A matching key line is replaced by Key=Value with no spaces, in the caller's
                ' spelling of the key.
                If lines(i).Contains("=") AndAlso String.Equals(lines(i).Substring(0, lines(i).IndexOf("=")).Trim(), Key, StringComparison.OrdinalIgnoreCase) Then
                    lines(i) = Key & "=" & Value
                    Return Save(lines)
                End If
                ' Blank lines do not move the insert point, so new keys go after the section's
                ' last non-blank line.
                If lines(i).Trim() <> "" Then sectionEnd = i + 1
            End If
        Next
        ' When the section is absent it is appended at the end of the file, followed by the key.
        If sectionEnd < 0 Then
            lines.Add("[" & Section & "]")
            sectionEnd = lines.Count
        End If
        lines.Insert(sectionEnd, Key & "=" & Value)
        Return Save(lines)
    End Function

    Public Function WriteInteger(ByVal Section As String, ByVal Key As String, ByVal Value As Integer) As Boolean
        Return WriteString(Section, Key, Value.ToString(Globalization.CultureInfo.InvariantCulture))
    End Function

    Public Function WriteLong(ByVal Section As String, ByVal Key As String, ByVal Value As Long) As Boolean
        Return WriteString(Section, Key, Value.ToString(Globalization.CultureInfo.InvariantCulture))
    End Function

    Public Function WriteDouble(ByVal Section As String, ByVal Key As String, ByVal Value As Double) As Boolean
        ' "R" keeps enough digits for the text to parse back to the same Double.
        Return WriteString(Section, Key, Value.ToString("R", Globalization.CultureInfo.InvariantCulture))
    End Function

    Public Function WriteDate(ByVal Section As String, ByVal Key As String, ByVal Value As Date) As Boolean
        ' This is the format that ReadDate parses back.
        Return WriteString(Section, Key, Value.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture))
    End Function

    ''' <summary>Removes a section and its keys.</summary>
    Public Function DeleteSection(ByVal Section As String) As Boolean
        Dim lines As List(Of String) = ReadLines()
        Dim kept As New List(Of String)
        Dim inSection As Boolean = False
        For Each line As String In lines
            Dim name As String = SectionName(line)
            ' Each header switches the state, so every section of that name is dropped, repeats
            ' included, while lines before the first header are kept.
            If name IsNot Nothing Then inSection = String.Equals(name, Section, StringComparison.OrdinalIgnoreCase)
            If Not inSection Then kept.Add(line)
        Next
        ' The file is rewritten even when the section is not there, so this returns True for a new
        ' name. GDsn.Save needs that before its chained writes.
        Return Save(kept)
    End Function

    Private Function Save(ByVal Lines As List(Of String)) As Boolean
        Try
            ' The folder is created first, so the first write to a new file works. Any failure
            ' returns False instead of raising.
            Directory.CreateDirectory(Path.GetDirectoryName(m_FileName))
            File.WriteAllLines(m_FileName, Lines)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
