Imports GDevice
Imports GTSKPrinting

''' <summary>The print task's jobs, through DMain and frmGTSKPrinting, on a fresh root each.</summary>
Public Class GTSKPrintingTests
    ''' <summary>
    ''' xUnit runs the constructor for each test, so every test gets a fresh root.
    ''' </summary>
    Private ReadOnly m_Root As New TestRoot()

    Public Sub New()
        ' DMain holds module-wide state that outlives a test. The start mode, printer list, pause
        ' flags, save request and admin-menu flag are reset here, so one test's pauses or printers
        ' can't leak into the next.
        Call New GBasic.GBGlobal().GB.Init(True)
        DMain.TskStartMode = GDevice.GTskPrinting.StartModeEnum.automatic
        DMain._printers.Clear()
        DMain.bPausedByMenu = False : DMain.bPausedByFile = False : DMain.bPausedByConfig = False
        DMain.bSaveRequest = False : DMain.bShowMenuAdmin = False
    End Sub

    ''' <summary>
    ''' Init must come before LoadPrinters. The message LoadPrinters returns is shown as the failure
    ''' text.
    ''' </summary>
    Private Sub StartTask()
        DMain.TSK = New GGTSKPrinting()
        Assert.True(DMain.TSK.Init())
        Dim message As String = Nothing
        Assert.True(DMain.LoadPrinters(message), message)
    End Sub

    ''' <summary>Drops a request into PRINT\WAIT, as the sale till does.</summary>
    Private Function Drop(ByVal code As String, ByVal type As ERequestType, ByVal printer As Short, Optional ByVal quantity As Integer = 1, Optional ByVal control As Integer = 0) As GRequest
        ' Every request uses desk D1, company C1 and ticket DAY, with one line "Day pass". Callers
        ' that set more fields save again to the same WAIT file.
        Dim r As New GRequest()
        r.Code.Value = code : r.CompanyCode.Value = "C1" : r.CashDeskCode.Value = "D1" : r.MainTicketCode.Value = "DAY"
        r.RequestType = type : r.LocalPrinterCode = printer : r.Quantity = quantity : r.ControlNumber = control : r.BatchNumOrder = 1
        r.Lines.Add("Day pass")
        Assert.True(r.Save(r.GetFileName("PRINT\WAIT")))
        Return r
    End Function

    ''' <summary>Takes the next waiting request, treats it and returns its INPROCESS state.</summary>
    Private Function Treat() As GRequest
        ' TreatRequest must take the file out of PRINT\WAIT. The result is then read back from the
        ' INPROCESS store by desk, code, local and distant printer.
        Dim r As GRequest = DMain.FindRequest()
        Assert.NotNull(r)
        DMain.TreatRequest(r)
        Assert.False(File.Exists(r.GetFileName("PRINT\WAIT")))
        Dim state As New GRequest()
        Assert.True(New GDevGlobal().GDev.FindRequestInProcess(r.CashDeskCode, r.Code, r.LocalPrinterCode, r.DistantPrinterCode, state))
        Return state
    End Function

    Private Sub PutCard(ByVal ParamArray lines() As String)
        ' A card in printer 1's reader. As ReadsTheTicketInTheReader shows, the first line comes
        ' back as the serial number and the other lines as data.
        File.WriteAllLines(m_Root.Combine("DEVICE", "PRINTER1", "IN", "CARD.TXT"), lines)
    End Sub

    Private Shared Function RunTask(ByVal arguments As String, Optional ByVal waitForExit As Boolean = True) As Process
        ' Runs the built task as its own process under mono, started directly rather than through
        ' the shell.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GTSKPrinting.exe") & """ " & arguments) With {.UseShellExecute = False}
        Dim task As Process = Process.Start(info)
        ' A run that does not exit within 60 seconds fails the test.
        If waitForExit Then Assert.True(task.WaitForExit(60000))
        Return task
    End Function

    <Fact>
    Public Sub StartRecoversStaleRequestsThenServesTheQueue()
        ' Removing the local INI shows that the task writes it again at start.
        File.Delete(m_Root.Combine("LocalIni", "GTSKPrinting.INI"))
        Directory.CreateDirectory(m_Root.Combine("PRINT", "INPROCESS"))
        ' A leftover request in error with quantity 2 should be finished at start. The next file
        ' holds an unreadable quantity and should be removed.
        File.WriteAllText(m_Root.Combine("PRINT", "INPROCESS", "D1_OLD_1_0.REQ"), "Code=OLD" & vbCrLf & "CashDeskCode=D1" & vbCrLf & "LocalPrinterCode=1" & vbCrLf & "Status=" & CInt(ERequestStatus.EError) & vbCrLf & "Quantity=2" & vbCrLf)
        File.WriteAllText(m_Root.Combine("PRINT", "INPROCESS", "D1_BAD_1_0.REQ"), "Quantity=x" & vbCrLf)
        ' In auto mode the task keeps serving, so it is not awaited. The Finally block kills it
        ' even when an assertion fails.
        Dim task As Process = RunTask("auto", False)
        Try
            Assert.True(TestRoot.WaitFor(Function() File.Exists(m_Root.Combine("PRINT", "TSKPRINTING.STATUS")), 60))
            Assert.Equal("OK", File.ReadAllText(m_Root.Combine("PRINT", "TSKPRINTING.STATUS")))
            Assert.True(File.Exists(m_Root.Combine("LocalIni", "GTSKPrinting.INI")))
            Dim stale As String = File.ReadAllText(m_Root.Combine("PRINT", "INPROCESS", "D1_OLD_1_0.REQ"))
            ' The stale request ends as a success with all of its quantity, 2, counted as printed.
            Assert.Contains("Status=" & CInt(ERequestStatus.ESuccess), stale)
            Assert.Contains("NumberOfPrinted=2", stale)
            Assert.False(File.Exists(m_Root.Combine("PRINT", "INPROCESS", "D1_BAD_1_0.REQ")))

            Drop("T1", ERequestType.ERTicket, 1, 2, 100)
            ' The running task picks up a new request from the queue by itself and prints both
            ' copies.
            Assert.True(TestRoot.WaitFor(Function() File.Exists(m_Root.Combine("DEVICE", "PRINTER1", "OUT", "D1_T1_1_0-2.txt")), 30))
            Assert.Contains("Start", File.ReadAllText(m_Root.Combine("TRACE", "GTSKPrinting.log")))
        Finally
            task.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub FirmwareUpdateFromTheCommandLineEndsWithItsExitCode()
        Dim device As String = m_Root.Combine("DEVICE", "FW")
        ' The first argument alone decides 10 for 99 and 12 for 2. With 1 and no UPDATES folder,
        ' the run ends with 1.
        Assert.Equal(10, RunTask("fwupdate 99 DISC,FW").ExitCode)
        Assert.Equal(12, RunTask("fwupdate 2 DISC,FW").ExitCode)
        Assert.Equal(1, RunTask("fwupdate 1 DISC,FW").ExitCode)
        Directory.CreateDirectory(Path.Combine(device, "UPDATES"))
        File.WriteAllText(Path.Combine(device, "UPDATES", "2.1.fw"), "image")
        ' Once a 2.1 image exists, the run ends with 0 and records 2.1 in FIRMWARE.VER.
        Assert.Equal(0, RunTask("fwupdate 1 DISC,FW").ExitCode)
        Assert.Equal("2.1", File.ReadAllText(Path.Combine(device, "FIRMWARE.VER")))
        File.WriteAllText(Path.Combine(device, "UPDATES", "3.0.fw"), "")
        ' An empty 3.0 image gives 20.
        Assert.Equal(20, RunTask("fwupdate 1 DISC,FW").ExitCode)
        File.WriteAllText(Path.Combine(device, "STATUS"), "7")
        ' With the empty 3.0 image still there, a STATUS file holding 7 turns the result to 14.
        Assert.Equal(14, RunTask("fwupdate 1 DISC,FW").ExitCode)
        File.WriteAllText(m_Root.Combine("DEVICE", "BLOCKED"), "")
        ' BLOCKED is a file, not a device folder, and gives 13.
        Assert.Equal(13, RunTask("fwupdate 1 DISC,BLOCKED").ExitCode)
        File.Delete(m_Root.Combine("LocalIni", "GTSKPrinting.INI"))
        File.Delete(m_Root.Combine("ModelLocalINI", "GTSKPrinting.INI"))
        ' With neither the local nor the model INI, the run ends with 100.
        Assert.Equal(100, RunTask("fwupdate 1 DISC,FW").ExitCode)
    End Sub
    <Fact>
    Public Sub TicketsArePrintedOnceTheirNumberPassesTheControl()
        StartTask()
        Drop("T1", ERequestType.ERTicket, 1, 2, 100)
        Dim state As GRequest = Treat()
        Assert.Equal(ERequestStatus.ESuccess, state.Status)
        Assert.Equal(2, state.NumberOfPrinted)
        Assert.Contains("Day pass", File.ReadAllText(m_Root.Combine("DEVICE", "PRINTER1", "OUT", "D1_T1_1_0-2.txt")))
        Dim last As GLastTicketNumber = Nothing
        Assert.True(New GDevGlobal().GDev.FindLastTicketNumber(state.CompanyCode, state.CashDeskCode, last))
        ' The control number 100 is kept as the desk's last ticket number, and later requests are
        ' checked against it.
        Assert.Equal(100, last.TicketNumber.Value)

        ' A number not above the last one is refused before anything prints.
        Drop("T2", ERequestType.ERTicket, 1, 1, 100)
        Assert.Equal(ERequestStatus.ETicketNumberControlError, Treat().Status)
        Assert.False(File.Exists(m_Root.Combine("DEVICE", "PRINTER1", "OUT", "D1_T2_1_0-1.txt")))

        ' A document goes to its printer.
        Drop("R1", ERequestType.EPrint, 2)
        Assert.Equal(ERequestStatus.ESuccess, Treat().Status)
        ' Printer 2 is not the ticket printer, yet the document still goes to its own OUT folder.
        Assert.True(File.Exists(m_Root.Combine("DEVICE", "PRINTER2", "OUT", "D1_R1_2_0-1.txt")))
    End Sub

    <Fact>
    Public Sub DuplicatesFollowTheirOriginal()
        StartTask()
        ' T5 has control number 5, and T5-D is its duplicate with no control number of its own.
        Drop("T5", ERequestType.ERTicket, 1, 1, 5)
        Dim original As GRequest = Treat()
        Drop("T5-D", ERequestType.ERTicket, 1)
        Dim duplicate As GRequest = Treat()
        ' The duplicate takes the original's serial number.
        Assert.Equal(original.SerialNumber.Value, duplicate.SerialNumber.Value)
        Assert.True(File.Exists(m_Root.Combine("DEVICE", "PRINTER1", "OUT", "D1_T5-D_1_0-1.txt")))

        ' When the original did not print, the duplicate ends at once, unprinted.
        File.WriteAllText(m_Root.Combine("DEVICE", "PRINTER1", "SERIAL"), "not a number")
        Drop("T6", ERequestType.ERTicket, 1, 1, 6)
        Treat()
        Drop("T6-D", ERequestType.ERTicket, 1)
        duplicate = Treat()
        Assert.Equal(ERequestStatus.ESuccess, duplicate.Status)
        Assert.False(File.Exists(m_Root.Combine("DEVICE", "PRINTER1", "OUT", "D1_T6-D_1_0-1.txt")))
    End Sub

    <Fact>
    Public Sub RequestsForAPrinterNotLoadedAreSetPrinterOff()
        StartTask()
        Drop("X1", ERequestType.ERTicket, 9)
        ' Printer 9 was never loaded, so the request fails without any device being touched.
        Assert.Equal(ERequestStatus.EPrinterOff, Treat().Status)
    End Sub

    <Fact>
    Public Sub ReadsTheTicketInTheReader()
        StartTask()
        PutCard("SN42", "Adult", "Valid 2026-12-15")
        Drop("P1", ERequestType.EReadTransaction, 1)
        Dim state As GRequest = Treat()
        Assert.Equal("SN42", state.SerialNumber.Value)
        ' Every card line after the serial number comes back as data, in order.
        Assert.Equal({"Adult", "Valid 2026-12-15"}, state.Data.ToArray())

        Drop("S1", ERequestType.EReadSerialNumber, 1)
        state = Treat()
        Assert.Equal(ERequestStatus.ESuccess, state.Status)
        Assert.Equal("SN42", state.SerialNumber.Value)

        ' A document printer reads nothing: the request is closed as done.
        Drop("P2", ERequestType.EReadTransaction, 2, 3)
        state = Treat()
        Assert.Equal(ERequestStatus.ESuccess, state.Status)
        ' The quantity 3 is counted as printed, even though nothing was read.
        Assert.Equal(3, state.NumberOfPrinted)
    End Sub

    <Fact>
    Public Sub RecyclesTheTicketInTheReader()
        StartTask()
        PutCard("SN7")
        Drop("C1", ERequestType.ERecycle, 1)
        Dim state As GRequest = Treat()
        Assert.Equal(ERequestStatus.ESuccess, state.Status)
        ' Recycling records the card's serial number and moves its file from IN to RECYCLED, which
        ' empties the reader.
        Assert.Equal({"SN7"}, state.RRecycledKeycards.ToArray())
        Assert.True(File.Exists(m_Root.Combine("DEVICE", "PRINTER1", "RECYCLED", "SN7.TXT")))
        Assert.False(File.Exists(m_Root.Combine("DEVICE", "PRINTER1", "IN", "CARD.TXT")))
    End Sub

    <Fact>
    Public Sub WritesThenReadsARentalCard()
        StartTask()
        PutCard("SN9")
        Dim r As GRequest = Drop("W1", ERequestType.EWriteRental, 1)
        ' Drop already saved the request without data, so it is saved again over the same WAIT
        ' file before it is treated.
        r.Data.Add("Skis 170")
        r.Save(r.GetFileName("PRINT\WAIT"))
        Assert.Equal(ERequestStatus.ESuccess, Treat().Status)
        Drop("L1", ERequestType.EReadRental, 1)
        Dim state As GRequest = Treat()
        Assert.Equal("SN9", state.SerialNumber.Value)
        ' Reading the rental back gives the same card serial number and the data written by W1.
        Assert.Equal({"Skis 170"}, state.Data.ToArray())
    End Sub

    <Fact>
    Public Sub PaymentTerminalAnswersFromTheAmount()
        StartTask()
        Dim r As GRequest = Drop("M1", ERequestType.EMonetic, 3)
        ' Printer 3 is the payment terminal. An amount of 12.5 is accepted, while M2, left with no
        ' amount, ends in error.
        r.Amount = 12.5
        r.Save(r.GetFileName("PRINT\WAIT"))
        Assert.Equal("Accepted", Treat().StatusText)
        Drop("M2", ERequestType.EMonetic, 3)
        Assert.Equal(ERequestStatus.EError, Treat().Status)
    End Sub

    <Fact>
    Public Sub TrayMenuPausesConfiguresTracesAndQuits()
        StartTask()
        ' The admin flag must be set before the form is built for these menu items to be tested.
        DMain.bShowMenuAdmin = True
        DMain.frmPrinting = New frmGTSKPrinting()
        DMain.frmPrinting.Show()
        Drop("T1", ERequestType.ERTicket, 1, 1, 1)

        DMain.frmPrinting.mnuPause_Click(Nothing, EventArgs.Empty)
        ' While paused, the tray text carries " - Paused" and FindRequest hands out nothing. A
        ' second click resumes and restores the plain name.
        Assert.EndsWith(" - Paused", DMain.MyNotifyIcon.Text)
        Assert.Null(DMain.FindRequest())
        DMain.frmPrinting.mnuPause_Click(Nothing, EventArgs.Empty)
        Assert.Equal("GTSKPrinting", DMain.MyNotifyIcon.Text)

        ' The pause file pauses too, and the menu can't pause over it.
        File.WriteAllText(m_Root.Combine("PRINT", "PAUSE"), "")
        Assert.Null(DMain.FindRequest())
        DMain.frmPrinting.mnuPause_Click(Nothing, EventArgs.Empty)
        ' The pause file already holds the queue, so the menu click does not set the menu pause.
        Assert.False(DMain.bPausedByMenu)
        File.Delete(m_Root.Combine("PRINT", "PAUSE"))

        ' After a save request, the next request taken is traced. Its send is kept on the request
        ' and written to the log.
        DMain.frmPrinting.mnuSave_Click(Nothing, EventArgs.Empty)
        Dim r As GRequest = DMain.FindRequest()
        Assert.True(r.TraceRequest)
        DMain.TreatRequest(r)
        Assert.StartsWith("Send:", r.TraceData.Single())
        Assert.Contains(" Send:", File.ReadAllText(m_Root.Combine("TRACE", "GTSKPrinting.log")))

        ' The first tray menu item opens one dialog. Answering it prints a test page on printer 1
        ' and leaves no configuration pause behind.
        Assert.Equal(1, TestRoot.AnsweringDialogs(Sub() DMain.frmPrinting.mnuPrinter_Click(DMain.MyNotifyIcon.ContextMenu.MenuItems(0), EventArgs.Empty)))
        Assert.True(File.Exists(m_Root.Combine("DEVICE", "PRINTER1", "OUT", "TEST.txt")))
        Assert.False(DMain.bPausedByConfig)

        DMain.frmPrinting.mnuQuit_Click(Nothing, EventArgs.Empty)
        Assert.True(DMain.frmPrinting.IsDisposed)
    End Sub

    <Fact>
    Public Sub InitFailsWithoutItsConfigurationOrMessageFile()
        ' A model INI that names a missing message file makes Init fail, and the failure is
        ' logged.
        File.WriteAllText(m_Root.Combine("ModelLocalINI", "GTSKPrinting.INI"), "[Database]" & vbCrLf & "Message=Message\Missing.MSG" & vbCrLf)
        Assert.False(New GGTSKPrinting().Init())
        Assert.Contains("Cannot read the message file", File.ReadAllText(m_Root.Combine("TRACE", "GTSKPrinting.log")))
        File.Delete(m_Root.Combine("ModelLocalINI", "GTSKPrinting.INI"))
        File.Delete(m_Root.Combine("LocalIni", "GTSKPrinting.INI"))
        ' With no INI at all, Init fails as well.
        Assert.False(New GGTSKPrinting().Init())
    End Sub

    <Fact>
    Public Sub LoadingStopsAtAPrinterThatFailsInitOrStatus()
        DMain.TSK = New GGTSKPrinting()
        Assert.True(DMain.TSK.Init())
        Dim message As String = Nothing
        Directory.CreateDirectory(m_Root.Combine("DEVICE", "PRINTER1"))
        ' A printer whose STATUS file holds 7 stops the loading. The message gives the status
        ' name, the code and the printer's label.
        File.WriteAllText(m_Root.Combine("DEVICE", "PRINTER1", "STATUS"), "7")
        Assert.False(DMain.LoadPrinters(message))
        Assert.Equal("EPrinterOff : 7 - Ticket printer", message)
        Directory.Delete(m_Root.Combine("DEVICE", "PRINTER1"), True)
        ' PRINTER1 now exists as a plain file where its folder should be, which makes the printer
        ' fail. The message starts with the printer's label.
        File.WriteAllText(m_Root.Combine("DEVICE", "PRINTER1"), "")
        Assert.False(DMain.LoadPrinters(message))
        Assert.StartsWith("Ticket printer: ", message)
    End Sub
End Class
