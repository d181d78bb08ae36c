''' <summary>An INI file: [Section] lines followed by Key=Value lines.</summary>
Public Class GConfig
    Private m_FileName As String

    Public Sub Init(ByVal FileName As String)
        m_FileName = FileName
    End Sub

    ''' <summary>Reads a key; False, with Value set to Default, when the file or key is missing.</summary>
    Public Function ReadString(ByVal Section As String, ByVal Key As String, ByVal [Default] As String, ByRef Value As String, Optional ByVal ShowError As Boolean = True) As Boolean
        Dim inSection As Boolean = False
        Value = [Default]
        If m_FileName Is Nothing OrElse Not File.Exists(m_FileName) Then Return False
        For Each line As String In File.ReadAllLines(m_FileName)
            Dim text As String = line.Trim()
            If text.StartsWith("[") AndAlso text.EndsWith("]") Then
                inSection = String.Equals(text.Substring(1, text.Length - 2).Trim(), Section, StringComparison.OrdinalIgnoreCase)
            ElseIf inSection AndAlso text.Contains("=") Then
                Dim name As String = text.Substring(0, text.IndexOf("=")).Trim()
                If String.Equals(name, Key, StringComparison.OrdinalIgnoreCase) Then
                    Value = text.Substring(text.IndexOf("=") + 1).Trim()
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    Public Function ReadLong(ByVal Section As String, ByVal Key As String, ByVal [Default] As Integer, ByRef Value As Integer) As Boolean
        Dim text As String = ""
        Value = [Default]
        If Not ReadString(Section, Key, "", text) OrElse Not Integer.TryParse(text, Value) Then
            Value = [Default]
            Return False
        End If
        Return True
    End Function
End Class
