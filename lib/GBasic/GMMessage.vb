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

    Private m_Next As IEnumerator(Of GMessage)

    ''' <summary>The first message of a domain, in number order; False when it has none.</summary>
    Public Function FindFirstMessage(ByVal Domain As Integer, ByRef Message As GMessage) As Boolean
        m_Next = m_Messages.Where(Function(m) m.Key.StartsWith(Domain & "/")).
            Select(Function(m) New GMessage With {.Domain = Domain, .Number = CInt(Val(m.Key.Substring(m.Key.IndexOf("/") + 1))), .Message = m.Value}).
            OrderBy(Function(m) m.Number).ToList().GetEnumerator()
        Return FindNextMessage(Message)
    End Function

    ''' <summary>The next message of the domain that FindFirstMessage began; False after the last.</summary>
    Public Function FindNextMessage(ByRef Message As GMessage) As Boolean
        If m_Next Is Nothing OrElse Not m_Next.MoveNext() Then Return False
        Message = m_Next.Current
        Return True
    End Function
End Class
