''' <summary>A message of a message file: its domain, its number and its text.</summary>
Public Class GMessage
    Public Property Domain As Integer
    Public Property Number As Integer
    Public Property Message As String = ""
End Class

''' <summary>
''' The last error of an engine: its message, how serious it is, where it happened (class and
''' method) and what it was about (Info).
''' </summary>
Public Class GError
    Public Property message As New GMessage()
    Public Property Level As EErrorLevel
    Public Property [Class] As String = ""
    Public Property Method As String = ""
    Public Property Info As String = ""
    Public Property Source As String = ""
    Public Property ErrNumber As Integer
    Public Property HelpFile As String = ""
    ''' <summary>The system's own text of the error, when the error comes from the system.</summary>
    Public Property System As String = ""

    ''' <summary>An error whose text is message Number of Domain in a message file.</summary>
    Public Sub Init(ByVal MMessage As GMMessage, ByVal Domain As Integer, ByVal Number As Integer, Optional ByVal Level As EErrorLevel = EErrorLevel.EError, Optional ByVal [Class] As String = "", Optional ByVal Method As String = "", Optional ByVal Info As String = "", Optional ByVal Source As String = "", Optional ByVal ErrNumber As Integer = 0, Optional ByVal HelpFile As String = "")
        InitWithString(MMessage.FindMessage(Domain, Number), Level, [Class], Method, Info, Source, ErrNumber, HelpFile)
        message.Domain = Domain
        message.Number = Number
    End Sub

    Public Sub InitWithString(ByVal Message As String, ByVal Level As EErrorLevel, ByVal [Class] As String, ByVal Method As String, Optional ByVal Info As String = "", Optional ByVal Source As String = "", Optional ByVal ErrNumber As Integer = 0, Optional ByVal HelpFile As String = "")
        Me.message = New GMessage With {.Message = Message}
        Me.Level = Level
        Me.Class = [Class]
        Me.Method = Method
        Me.Info = Info
        Me.Source = Source
        Me.ErrNumber = ErrNumber
        Me.HelpFile = HelpFile
    End Sub

    ''' <summary>The message, then where it happened and what it was about.</summary>
    Public Overrides Function ToString() As String
        Dim text As String = message.Message & " (" & [Class] & "." & Method & ")"
        If Info <> "" Then text &= " " & Info
        If ErrNumber <> 0 Then text &= " [" & ErrNumber & "]"
        Return text
    End Function
End Class
