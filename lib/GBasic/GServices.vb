''' <summary>A server the sale screen keeps a connection to, which the user can reconnect.</summary>
Public Interface IServerManager
    ReadOnly Property Name As String
    Function IsConnected() As Boolean
    Function Reconnect() As Boolean
End Interface

''' <summary>
''' The help of a program: a help file (GHelpPath\name.chm) and its topics. No help viewer is here:
''' displaying one is a plain stand-in that names the help file and the topic in a message.
''' </summary>
Public Class GMHelp
    Public Property FileName As String = ""

    Public Sub Display(Optional ByVal Owner As Integer = 0)
        DisplayTopic(Owner, "")
    End Sub

    Public Sub DisplayTopic(ByVal Owner As Integer, ByVal Topic As String)
        MsgBox(FileName & If(Topic = "", "", vbCrLf & Topic), MsgBoxStyle.Information)
    End Sub
End Class
