Imports GBasic

''' <summary>
''' The print task's start mode and its start signals. The program that starts the task in
''' automatic mode passes "auto" on its command line; the task reports to it through the files
''' PRINT\TSKPRINTING.START (running) and PRINT\TSKPRINTING.STATUS ("OK", or "ERROR" and why).
''' </summary>
Public Class GTskPrinting
    Public Enum StartModeEnum
        manual = 0
        automatic = 1
    End Enum

    Private Shared m_StartMode As StartModeEnum = StartModeEnum.manual

    Public Shared Sub SetStartMode(ByVal CommandLine As String)
        m_StartMode = If(CommandLine.Split(" "c).Any(Function(w) w.Equals("auto", StringComparison.OrdinalIgnoreCase)), StartModeEnum.automatic, StartModeEnum.manual)
    End Sub

    Public Shared Function GetStartMode() As StartModeEnum
        Return m_StartMode
    End Function

    Public Shared Sub SignalStart()
        File.WriteAllText(GGDevice.PrintFolder("TSKPRINTING.START"), DateTime.Now.ToString("s"))
    End Sub

    Public Shared Sub SignalStatus(ByVal Ok As Boolean, ByVal Message As String)
        File.WriteAllText(GGDevice.PrintFolder("TSKPRINTING.STATUS"), If(Ok, "OK", "ERROR" & vbCrLf & Message))
    End Sub
End Class
