Imports GBasic

''' <summary>
''' The print task's start mode and its start signals. The sale till starts the task
''' (GTSKPrinting.exe, beside its own program) in automatic mode by passing "auto" on its command
''' line; the task reports to it through the files PRINT\TSKPRINTING.START (its process id, once
''' running) and PRINT\TSKPRINTING.STATUS ("OK", or "ERROR" and why).
''' </summary>
Public Class GTskPrinting
    Public Enum StartModeEnum
        manual = 0
        automatic = 1
    End Enum

    ''' <summary>How long the sale till waits for the task to say how its start went.</summary>
    Private Const StartSeconds As Integer = 60

    Private Shared m_StartMode As StartModeEnum = StartModeEnum.manual

    Public Shared Sub SetStartMode(ByVal CommandLine As String)
        m_StartMode = If(CommandLine.Split(" "c).Any(Function(w) w.Equals("auto", StringComparison.OrdinalIgnoreCase)), StartModeEnum.automatic, StartModeEnum.manual)
    End Sub

    Public Shared Function GetStartMode() As StartModeEnum
        Return m_StartMode
    End Function

    Public Shared Sub SignalStart()
        File.WriteAllText(GGDevice.PrintFolder("TSKPRINTING.START"), CStr(Process.GetCurrentProcess().Id))
    End Sub

    Public Shared Sub SignalStatus(ByVal Ok As Boolean, ByVal Message As String)
        File.WriteAllText(GGDevice.PrintFolder("TSKPRINTING.STATUS"), If(Ok, "OK", "ERROR" & vbCrLf & Message))
    End Sub

    ''' <summary>The running task, from the process id it signalled; Nothing when it is not running.</summary>
    Private Shared Function RunningTask() As Process
        Dim id As Integer
        Try
            If Not Integer.TryParse(File.ReadAllText(GGDevice.PrintFolder("TSKPRINTING.START")).Trim(), id) Then Return Nothing
            Dim task As Process = Process.GetProcessById(id)
            Return If(task.HasExited, Nothing, task)
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is InvalidOperationException
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Starts the print task in automatic mode, unless it runs already, and waits for it to load
    ''' its printers. False, with GDev.Error set, when it does not start or fails to load them.
    ''' </summary>
    Public Shared Function StartTskPrinting() As Boolean
        Dim statusFile As String = GGDevice.PrintFolder("TSKPRINTING.STATUS")
        Dim engine As GGDevice = New GDevGlobal().GDev
        If RunningTask() IsNot Nothing AndAlso File.Exists(statusFile) AndAlso File.ReadAllText(statusFile).StartsWith("OK") Then Return True
        File.Delete(statusFile)
        Try
            ' A host program named after the task beside it (as the start command sets it up under
            ' Mono) runs the task under the task's own process name.
            Dim task As String = Path.Combine(GGBasic.GetExePath(), "GTSKPrinting.exe")
            Dim host As String = Path.Combine(GGBasic.GetExePath(), "GTSKPrinting")
            If File.Exists(host) Then Process.Start(host, """" & task & """ auto") Else Process.Start(task, "auto")
        Catch ex As Exception
            engine.Error.InitWithString(ex.Message, EErrorLevel.Critical, "GTskPrinting", "StartTskPrinting", "GTSKPrinting.exe", "", 0, "")
            Return False
        End Try
        Dim until As DateTime = DateTime.Now.AddSeconds(StartSeconds)
        Do Until File.Exists(statusFile)
            If DateTime.Now > until Then
                engine.Error.InitWithString("The print task did not start", EErrorLevel.Critical, "GTskPrinting", "StartTskPrinting", "", "", 0, "")
                Return False
            End If
            Threading.Thread.Sleep(250)
        Loop
        Threading.Thread.Sleep(100)
        Dim status() As String = File.ReadAllLines(statusFile)
        If status.Length > 0 AndAlso status(0) = "OK" Then Return True
        engine.Error.InitWithString(If(status.Length > 1, status(1), "The print task failed to start"), EErrorLevel.Critical, "GTskPrinting", "StartTskPrinting", "", "", 0, "")
        Return False
    End Function

    ''' <summary>Ends the print task; with WaitForExit, returns once it has ended.</summary>
    Public Shared Sub StopTskPrinting(ByVal WaitForExit As Boolean)
        Dim task As Process = RunningTask()
        If task IsNot Nothing Then
            task.Kill()
            If WaitForExit Then task.WaitForExit()
        End If
        File.Delete(GGDevice.PrintFolder("TSKPRINTING.START"))
        File.Delete(GGDevice.PrintFolder("TSKPRINTING.STATUS"))
    End Sub
End Class
