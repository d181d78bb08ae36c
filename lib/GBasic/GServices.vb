''' <summary>A server the sale screen keeps a connection to, which the user can reconnect.</summary>
Public Interface IServerManager
    ReadOnly Property Name As String
    Function IsConnected() As Boolean
    Function Reconnect() As Boolean
End Interface

''' <summary>
''' The help of a program: a help file (GHelpPath\name.chm) and its topics. Displaying opens the
''' file with the program this computer has for it.
''' </summary>
Public Class GMHelp
    Public Property FileName As String = ""

    Public Sub Display(Optional ByVal Owner As Integer = 0)
        DisplayTopic(Owner, "")
    End Sub

    Public Sub DisplayTopic(ByVal Owner As Integer, ByVal Topic As String)
        If Not File.Exists(FileName) Then
            MsgBox("Help file not found: " & FileName & If(Topic = "", "", " (" & Topic & ")"), MsgBoxStyle.Exclamation)
            Return
        End If
        Process.Start(FileName)
    End Sub
End Class
