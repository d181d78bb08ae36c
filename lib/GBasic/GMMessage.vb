''' <summary>
''' A message file: the texts shown to users, found by domain and number. It is an INI file whose
''' sections are the domain numbers and whose keys are the message numbers.
''' </summary>
Public Class GMMessage
    Private ReadOnly m_Messages As New Dictionary(Of String, String)

    Public Function Init(ByVal FileName As String) As Boolean
        Dim domain As String = ""
        m_Messages.Clear()
        If Not File.Exists(FileName) Then Return False
        Try
            For Each line As String In File.ReadAllLines(FileName, System.Text.Encoding.UTF8)
                Dim text As String = line.Trim()
                If text.StartsWith("[") AndAlso text.EndsWith("]") Then
                    domain = text.Substring(1, text.Length - 2).Trim()
                ElseIf text.Contains("=") Then
                    m_Messages(domain & "/" & text.Substring(0, text.IndexOf("=")).Trim()) = text.Substring(text.IndexOf("=") + 1)
                End If
            Next
        Catch ex As IOException
            Return False
        End Try
        Return True
    End Function

    ''' <summary>The text of a message; an unknown message gives "domain/number".</summary>
    Public Function FindMessage(ByVal Domain As Integer, ByVal Number As Integer) As String
        Dim text As String = Nothing
        If m_Messages.TryGetValue(Domain & "/" & Number, text) Then Return text
        Return Domain & "/" & Number
    End Function
End Class
