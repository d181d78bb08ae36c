' Runs the printing task as a tray application. At start it reads the command line, refuses to run
' twice, settles requests left in the PRINT\INPROCESS folder, loads and checks a driver for each
' local printer, and offers any pending firmware updates before it runs the printing form.
' FindRequest and TreatRequest claim a waiting request by moving its file from PRINT\WAIT to
' PRINT\INPROCESS. They then pass it, by request type, to a handler that drives the printer and
' polls the INPROCESS file until a final status appears. Module flags hold the pause state that
' CheckTskPaused and UpdateContext share, and _printers holds the drivers that every handler uses
' until ExitTask disposes them.
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports GBasicCS.GTrace
Imports GDevice
Imports GPrinterFactory.GGPrinterFactory
Imports GUI.GGUI

Module DMain

  ''' <summary>
  ''' Message domain that is combined with ELabel values to look up localised texts in MMessage.
  ''' </summary>
  Private Const MyDomain As GDeclaration.EUITSKPDomain = GDeclaration.EUITSKPDomain.EUITDTskPrinting

  Public Config As New Global.GBasic.GConfig
  Public MMessage As New Global.GBasic.GMMessage

  Public frmPrinting As frmGTSKPrinting

  Public TimerValue As Integer
  ''' <summary>
  ''' CheckTskPaused and UpdateContext combine the three pause flags. Only bPausedByFile is assigned
  ''' in this module, and it is refreshed from the device pause setting.
  ''' </summary>
  Public bPausedByMenu As Boolean ' Interruption depuis le menu
  Public bPausedByFile As Boolean ' Interruption d'une impression par fichier
  Public bPausedByConfig As Boolean

  Public bShowMenuAdmin As Boolean
  ''' <summary>
  ''' Set by the -save word after g7. FindRequest copies it into each request's TraceRequest, and
  ''' RequestEdit appends the driver output data to the request trace.
  ''' </summary>
  Public bSaveRequest As Boolean
  Public MyNotifyIcon As New NotifyIcon

  ''' <summary>
  ''' Drivers for local printers that passed initialisation and the status check in LoadPrinters.
  ''' GetPrinter, HandleFirmwareUpdate and ExitTask read this list.
  ''' </summary>
  Public _printers As New List(Of GDevice.GPrinterDriver)

  Public TSK As GGTSKPrinting
  Public TskStartMode As GDevice.GTskPrinting.StartModeEnum

  ''' <summary>
  ''' UpdateContext passes this to the form's SetPause, and a menu pause is reported apart from the
  ''' other pause causes.
  ''' </summary>
  Public Enum TskModeEnum
    Run = 0
    PausedByMenu = 1
    PausedBySystem = 2
  End Enum

  Private Enum ELabel

    ERequestFound
    EStarting
    EPrinter
    EStartingNotPossible
    EPrinterNotDefined
    EFinished
    EErrorLoad

  End Enum

  Public Sub ErrorDisplay(msg As String, Optional title As String = "")
    Trace(GBasicCS.TraceLevel.WARNING, msg)
    ' In automatic start mode no dialog appears, so the warning exists only in the trace.
    If TskStartMode <> GDevice.GTskPrinting.StartModeEnum.automatic Then
      If title = "" Then
        MsgBox(msg, MsgBoxStyle.Exclamation)
      Else
        MsgBox(msg, MsgBoxStyle.Exclamation, title)
      End If
    End If
  End Sub

  Public Sub Trace(level As GBasicCS.TraceLevel, format As String, ParamArray params() As Object)
    GGDevice.TracePrintEngine.Print(level, format, params)
  End Sub

  ''' <summary>
  ''' Disposes each loaded driver and then closes the form. Closing the form ends Application.Run in
  ''' Main, whose Finally block then removes the tray icon.
  ''' </summary>
  Public Sub ExitTask()
    For Each printer As GDevice.GPrinterDriver In _printers
      printer.Dispose()
    Next

    frmPrinting.Close()
  End Sub

  ''' <summary>
  ''' Builds _printers from local printers only and stops at the first driver whose Init fails or
  ''' whose status does not become ESuccess. Drivers added before that failure stay in the list. On
  ''' False, strErrorMessage carries the reason, prefixed with the printer name when it comes from
  ''' Init.
  ''' </summary>
  Public Function LoadPrinters(ByRef strErrorMessage As String) As Boolean
    strErrorMessage = ""
    Dim statusPrinter As GDevice.GDeclaration.ERequestStatus
    Dim mssg As String
    Dim prs As GDevice.GPrinter() = GDevice.GPrinter.GetAllPrinters()

    For Each pr As GDevice.GPrinter In prs
      If pr.IsLocal Then
        Dim pd As GDevice.GPrinterDriver = CreatePrinterDriver(pr)
        ' A printer for which CreatePrinterDriver gives Nothing is skipped and does not fail the
        ' load.
        If pd IsNot Nothing Then
          If Not pd.Init(TskStartMode = GDevice.GTskPrinting.StartModeEnum.automatic, strErrorMessage) Then
            ' A driver failure without text becomes "name: Unknown error". Only a failure that
            ' came with text is traced and, in manual mode, shown in a dialog.
            If String.IsNullOrEmpty(strErrorMessage) Then
              strErrorMessage = String.Format("{0}: Unknown error", pr.PrinterName)
            Else
              strErrorMessage = String.Format("{0}: {1}", pr.PrinterName, strErrorMessage)
              Trace(GBasicCS.TraceLevel.WARNING, strErrorMessage)
              If TskStartMode = GDevice.GTskPrinting.StartModeEnum.manual Then
                MsgBox(strErrorMessage, MsgBoxStyle.Critical, _
                  pr.PrinterName)
              End If
            End If
            Return False
          End If

          ' Seeded with EError so that the loop queries the driver status at least once.
          statusPrinter = GDevice.GDeclaration.ERequestStatus.EError
          Do While statusPrinter <> GDevice.GDeclaration.ERequestStatus.ESuccess
            statusPrinter = pd.GetStatus
            If Not (statusPrinter = GDevice.GDeclaration.ERequestStatus.ESuccess) Then
              Dim statutLabel As String = GDeviceGDevGlobal_definst.GDev.GetStatus(statusPrinter)
              ' In manual mode the operator can retry the status query any number of times, or
              ' cancel, which aborts the whole load. In other modes the first non-success status
              ' aborts it, with a traced message built as "label : status - printer name".
              If TskStartMode = GDevice.GTskPrinting.StartModeEnum.manual Then
                mssg = statutLabel & " : " & statusPrinter
                If MsgBoxResult.Cancel = GUI.GMessageBox.RetryCancel(mssg, MMessage.FindMessage(MyDomain, ELabel.EErrorLoad) & " " & pr.PrinterName) Then
                  Return False
                End If
              Else
                strErrorMessage = statutLabel & " : " & statusPrinter & " - " & pr.PrinterName
                Trace(GBasicCS.TraceLevel.WARNING, strErrorMessage)
                Return False
              End If
            End If
          Loop
          _printers.Add(pd)
        End If
      End If
    Next

    Return True
  End Function

  ''' <summary>
  ''' Used as the process exit code of the fwupdate command. 0 and 1 are normal outcomes, 10 to 14
  ''' mark a setup step that failed before the update, 20 and 21 a failure during the update, and
  ''' 100 a task initialisation failure.
  ''' </summary>
  Private Enum UpdateFirmareResult
    Ok = 0
    NothingToUpdate = 1

    BadPrinterType = 10
    ErrorCreatePrinterDriver = 11
    NotFirmwareUpdatable = 12
    InitPrinterFailed = 13
    ConnectFailed = 14

    FirmwareUpdateFailed = 20
    UnknownException = 21

    InitFailed = 100
  End Enum

  ''' <summary>
  ''' Runs a standalone firmware update for one printer, given by its type code and parameter
  ''' string, without loading the local printer list. Each step that can fail maps to its own
  ''' result, so the exit code shows where the run stopped.
  ''' </summary>
  Private Function UpdateFirmare(printerTypeCode As GDevice.GDeclaration.EPrinterType, commParams As String) As UpdateFirmareResult
    TSK = New GGTSKPrinting
    If Not TSK.Init() Then
      Return UpdateFirmareResult.InitFailed
    End If

    Dim printerType = GPrinterType.GetKnownPrinterType(printerTypeCode)
    If printerType Is Nothing Then
      Return UpdateFirmareResult.BadPrinterType
    End If

    ' The driver is built from a GPrinter assembled here, not from the printers that
    ' GetAllPrinters returns.
    Dim pd = CreatePrinterDriver(New GPrinter With {.PrinterType = printerType, .Param = commParams})
    If pd Is Nothing Then
      Return UpdateFirmareResult.ErrorCreatePrinterDriver
    End If

    ' A Return inside this Try still passes through Finally, so the driver is disposed on every
    ' path after its creation, including NotFirmwareUpdatable and exceptions.
    Try
      Dim fwUpd As GDevice.IFirmwareUpdatable = TryCast(pd, GDevice.IFirmwareUpdatable)
      If fwUpd Is Nothing Then
        Return UpdateFirmareResult.NotFirmwareUpdatable
      End If

      Dim strErrorMessage As String = ""
      If Not pd.Init(TskStartMode = GDevice.GTskPrinting.StartModeEnum.automatic, strErrorMessage) Then
        Return UpdateFirmareResult.InitPrinterFailed
      End If

      Dim statusPrinter As GDevice.GDeclaration.ERequestStatus = pd.GetStatus
      If statusPrinter <> GDevice.GDeclaration.ERequestStatus.ESuccess Then
        Return UpdateFirmareResult.ConnectFailed
      End If

      Dim updates = fwUpd.QueryFirmwareUpdates()
      ' Both Nothing and an empty array count as NothingToUpdate, which gives exit code 1.
      If updates Is Nothing OrElse updates.Length = 0 Then
        Return UpdateFirmareResult.NothingToUpdate
      End If

      Dim updatesWithDevice As New List(Of FirmwareUpdateWithDevice)
      For Each upd In updates
        updatesWithDevice.Add(New FirmwareUpdateWithDevice(pd, upd))
      Next

      ' All updates go in one batch with True as the second argument, the value that
      ' HandleFirmwareUpdate passes only in automatic mode.
      If GDevice.frmFirmwareUpdate.UpdateFirmwares(updatesWithDevice.ToArray(), True) Then
        Return UpdateFirmareResult.Ok
      End If
      Return UpdateFirmareResult.FirmwareUpdateFailed
    Catch ex As Exception
      Return UpdateFirmareResult.UnknownException
    Finally
      pd.Dispose()
    End Try
  End Function

  <STAThread()>
  Public Sub Main()
    Application.EnableVisualStyles()
    Application.SetCompatibleTextRenderingDefault(False)

    ' The switches are read before the start mode is set. "g7" enables the admin menu, and "-save"
    ' as the second word also enables request tracing. "fwupdate <type> <params>" runs
    ' UpdateFirmare and exits with its result, so "fwupdate 4 X" ends with code 1 when the printer
    ' reports no updates. The line is split on single spaces, so a parameter that contains a
    ' space, or any other word count, makes fwupdate fall through to the normal start.
    If Not String.IsNullOrWhiteSpace(Command()) Then
      Dim cmdLine As String() = Command.Split(" ")
      Select Case cmdLine(0).ToLower()
        Case "g7"
          bShowMenuAdmin = True
          bSaveRequest = (cmdLine.Length >= 2 AndAlso cmdLine(1) = "-save")
        Case "fwupdate"
          If (cmdLine.Length = 3) Then
            ' The enum value becomes the exit code. This Return comes before the Try, so no tray
            ' icon is created and no Finally cleanup runs.
            Environment.ExitCode = UpdateFirmare(CInt(cmdLine(1)), cmdLine(2))
            Return
          End If
      End Select
    End If

    ' The Finally block also runs on the early exits below, such as a second instance or a failed
    ' initialisation, so the tray icon is hidden and disposed on those paths too.
    Try
      'creation du logo dans la barre des taches
      With MyNotifyIcon
        .Icon = LoadIconFromAssembly("Printer_Load.ico", System.Reflection.Assembly.GetExecutingAssembly)
        .Visible = True
      End With

      ' The start mode comes from the full command line. Through TskStartMode it decides whether
      ' ErrorDisplay and LoadPrinters show dialogs and which flag driver Init receives.
      GDevice.GTskPrinting.SetStartMode(Command())
      TskStartMode = GDevice.GTskPrinting.GetStartMode()

      ' UBound of the process array is its count minus one. Two matching processes give UBound 1,
      ' so a value above 0 means another instance of this executable is already running.
      If UBound(Diagnostics.Process.GetProcessesByName(Diagnostics.Process.GetCurrentProcess.ProcessName)) > 0 Then
        MsgBox("La tâche d'impression est déja lancée")
        Exit Sub
      End If

      TSK = New GGTSKPrinting
      ' A failed task initialisation stops here, before any start or status signal is sent.
      If Not TSK.Init Then Return

      'signaler au système que l'on passe en mode opérationel
      GDevice.GTskPrinting.SignalStart()

      ' Leftover INPROCESS files are settled before any printer is loaded, so requests from a
      ' previous run are closed before a new request is handled.
      CheckOldRequest()

      Dim mes As String = Nothing
      ' A load failure is reported through SignalStatus with its message and ends the task. The
      ' success signal is sent only after the firmware updates have been handled.
      If Not LoadPrinters(mes) Then
        GDevice.GTskPrinting.SignalStatus(False, mes)
        Exit Sub
      End If
      ' Must follow LoadPrinters, because it looks only at the drivers in _printers.
      HandleFirmwareUpdate()

      GDevice.GTskPrinting.SignalStatus(True, Nothing)

      Trace(GBasicCS.TraceLevel.INFORMATION, "Start")

      frmPrinting = New frmGTSKPrinting()
      Application.Run(frmPrinting)
    Finally
      Trace(GBasicCS.TraceLevel.INFORMATION, "Exit - " & GetMemInfo())
      With MyNotifyIcon
        .Visible = False
        If .Icon IsNot Nothing Then
          .Icon.Dispose()
          .Icon = Nothing
        End If
        .Dispose()
      End With
      MyNotifyIcon = Nothing
      Skidata.Internationalization.ResourceFileManager.MyInstance.Dispose()
    End Try
  End Sub

  ''' <summary>
  ''' Formats private memory and managed heap size in whole megabytes, so 157286400 bytes / 1048576
  ''' gives 150. A failure returns the exception text instead, so the exit trace in Main is still
  ''' written.
  ''' </summary>
  Friend Function GetMemInfo() As String
    Try
      Return String.Format("Memory={0:F0}MB GCMem={1:F0}MB", Process.GetCurrentProcess().PrivateMemorySize64 / (1024 * 1024), GC.GetTotalMemory(False) / (1024 * 1024))
    Catch ex As Exception
      Return ex.Message
    End Try
  End Function

  ''' <summary>
  ''' Gathers the pending updates of every loaded driver that supports firmware updates into one
  ''' list and starts a single update run for them. A driver that returns Nothing adds nothing, and
  ''' no run starts when the list stays empty.
  ''' </summary>
  Public Sub HandleFirmwareUpdate()
    Dim updatesWithDevice As New List(Of FirmwareUpdateWithDevice)
    For Each pd In _printers
      Dim fwUpd As IFirmwareUpdatable = TryCast(pd, IFirmwareUpdatable)
      If fwUpd IsNot Nothing Then
        Dim updates = fwUpd.QueryFirmwareUpdates()
        If updates IsNot Nothing Then
          For Each upd In updates
            updatesWithDevice.Add(New FirmwareUpdateWithDevice(pd, upd))
          Next
        End If
      End If
    Next
    If updatesWithDevice.Count <> 0 Then
      GDevice.frmFirmwareUpdate.UpdateFirmwares(updatesWithDevice.ToArray(), TskStartMode = GDevice.GTskPrinting.StartModeEnum.automatic)
    End If
  End Sub

  '*****************************************************
  'Desc: Verification de l'etat interruption du module
  'Return: boolean : true si le process doit être arreté, false sinon
  '*****************************************************
  Public Function CheckTskPaused() As Boolean

    ' A configuration or menu pause wins without the device pause setting being read, so
    ' bPausedByFile keeps its last value while either of them is set.
    If bPausedByConfig Or bPausedByMenu Then
      Return True
    End If

    Dim paused As Boolean = GDeviceGDevGlobal_definst.GDev.GetPausePrint
    ' UpdateContext runs only when the device setting changes, so repeated polls do not refresh
    ' the form each time.
    If paused <> bPausedByFile Then
      bPausedByFile = paused
      UpdateContext()
    End If

    Return bPausedByFile

  End Function

  Public Sub UpdateContext()

    Dim tskMode As TskModeEnum

    ' The menu pause takes precedence, so menu plus file pause shows PausedByMenu, while
    ' configuration or file pause alone shows PausedBySystem. Run is shown only when all three
    ' flags are clear, and frmPrinting must already exist.
    If bPausedByConfig Or bPausedByMenu Or bPausedByFile Then
      If bPausedByMenu Then
        tskMode = TskModeEnum.PausedByMenu
      Else
        tskMode = TskModeEnum.PausedBySystem
      End If
    Else
      tskMode = TskModeEnum.Run
    End If
    frmPrinting.SetPause(tskMode)
  End Sub

  ''' <summary>
  ''' Returns Nothing while the task is paused or when the device finds no waiting request.
  ''' Otherwise it returns the filled request, with its trace flag set from bSaveRequest.
  ''' </summary>
  Public Function FindRequest() As GDevice.GRequest
    If CheckTskPaused() Then
      Return Nothing
    End If
    Dim r As New GDevice.GRequest()
    If Not GDeviceGDevGlobal_definst.GDev.FindRequestWait(r) Then
      Return Nothing
    End If
    r.TraceRequest = bSaveRequest
    Return r
  End Function

  ''' <summary>
  ''' Claims a waiting request by moving or rewriting its file from PRINT\WAIT to PRINT\INPROCESS,
  ''' checks the ticket numbering and dispatches by request type. A request type not listed in the
  ''' Select is claimed but gets no handler and no status change here.
  ''' </summary>
  Public Sub TreatRequest(Request As GDevice.GRequest)
    Dim b As Boolean
    Dim filew As New GBasic.GBasicFile
    Dim fileip As New GBasic.GBasicFile

    filew.Path = Request.GetFileName("PRINT\WAIT")
    fileip.Path = Request.GetFileName("PRINT\INPROCESS")

    ' This handler covers only the file handling up to On Error GoTo 0, so errors in the handlers
    ' below do not jump to TraitError.
    On Error GoTo TraitError
    ' Détruire INPROCESS si existe
    If fileip.IsAccessible(False) Then
      b = fileip.Delete()
    End If

    ' S'il existe un duplicata dont l'original a réussi (Ticket ou Print), on écrit directement dans INPROCESS, et on reviendra sur l'original plus tard
    Dim cache As CacheData = Nothing
    ' Only a duplicate whose original sits in the current batch cache takes this path. A duplicate
    ' with no cache entry is moved like any other request.
    If Request.IsDuplicate() AndAlso CacheData.TryGetFromCache(Request, cache) Then
      ' S'il existe un original à -0, et que celui-ci n'a pas réussi, on ne perd pas de temps (gain 20s)
      ' => Terminer directement le duplicata.
      If (Not cache.OkPrint) And (cache.RequestType = GDevice.GDeclaration.ERequestType.ERTicket) Then
        ' The duplicate is saved as finished, with full count and ESuccess, and its WAIT file is
        ' removed only if the save worked. Nothing is sent to the printer.
        Request.NumberOfPrinted = Request.Quantity
        Request.Status = GDevice.GDeclaration.ERequestStatus.ESuccess
        b = Request.Save(fileip.Path)
        If b Then
          b = filew.Delete
        End If
        Return
      End If
      ' After a successful original, its serial number and UPID are copied into the duplicate only
      ' where the duplicate has none, so values already in the request are kept.
      If cache.OkPrint Then
        If String.IsNullOrEmpty(Request.SerialNumber.Value) Then
          Request.SerialNumber.Value = cache.SerialNumber
        End If
        If (Request.RTicketsCodes IsNot Nothing) Then
          If Request.RTicketsCodes.Count > 0 Then
            If String.IsNullOrEmpty(Request.RTicketsCodes(1).PermissionSerialNumber) Then
              Request.RTicketsCodes(1).PermissionSerialNumber = cache.Upid
            End If
          End If
        End If
      End If
      ' A save of the changed request replaces the plain move used for other requests, because the
      ' duplicate's fields may have changed above.
      b = Request.Save(fileip.Path)
      If b Then
        b = filew.Delete
      End If
    Else
      b = filew.Move(fileip.Path)
    End If
    On Error GoTo 0

    ' A request for a local printer code with no loaded driver is closed as EPrinterOff in its
    ' INPROCESS file.
    Dim PrinterDriver = GetPrinter(Request.LocalPrinterCode)
    If PrinterDriver Is Nothing Then
      Request.Status = GDevice.GDeclaration.ERequestStatus.EPrinterOff
      Request.UpdateInProcess()
      Exit Sub
    End If

    Select Case Request.RequestType
      Case GDevice.GDeclaration.ERequestType.ERTicket
        ' ici on lance une numerotation specifiques aux tickets TSK
        If Not (Request.IsSpecimen Or Request.IsDuplicate Or Request.MainTicketCode.Value = "") Then
          Dim lastT As GDevice.GLastTicketNumber = Nothing
          If GDeviceGDevGlobal_definst.GDev.FindLastTicketNumber(Request.CompanyCode, Request.CashDeskCode, lastT) Then
            If Request.GetControlNumber <= lastT.TicketNumber.Value Then
              Request.Status = GDevice.GDeclaration.ERequestStatus.ETicketNumberControlError
              b = Request.UpdateInProcess()
              Exit Sub
            End If
          End If

          ' The number is stored before the print result is known, so a later request with the
          ' same control number is refused.
          b = GDeviceGDevGlobal_definst.GDev.SaveLastTicketNumber(Request.CompanyCode, Request.CashDeskCode, Request.GetControlNumber())

        End If
        RequestEdit(PrinterDriver, Request)

      Case GDevice.GDeclaration.ERequestType.EReadTransaction
        RequestReadPermission(PrinterDriver, Request)

      Case GDevice.GDeclaration.ERequestType.EPrint
        RequestEdit(PrinterDriver, Request)

      Case GDevice.GDeclaration.ERequestType.ERecycle
        RequestRecycle(PrinterDriver, Request)

      Case GDevice.GDeclaration.ERequestType.EWriteRental
        RequestRentalWrite(PrinterDriver, Request)

      Case GDevice.GDeclaration.ERequestType.EReadRental
        RequestRentalRead(PrinterDriver, Request)

      Case GDevice.GDeclaration.ERequestType.EReadSerialNumber
        RequestGetSerialNumber(PrinterDriver, Request)

      Case GDevice.GDeclaration.ERequestType.EMonetic
        RequestTreatMonetic(PrinterDriver, Request)
    End Select

    Exit Sub
TraitError:
    ' Error 58 is the runtime's "file already exists". The stale INPROCESS file is deleted and
    ' Resume repeats the statement that failed. Any other error is traced and followed by a
    ' one-second pause, and the request is not dispatched.
    If Err.Number = 58 Then
      ' Fichier INPROCESS Déjà existant
      ' Supprimer IP et retraiter !
      If fileip.IsAccessible(False) Then
        b = fileip.Delete()
      End If
      Resume
    End If
    Trace(GBasicCS.TraceLevel.WARNING, "FindAndTreatRequest : error moving file WAIT->INPROCESS : (" & Err.Number & ") " & Err.Description & vbCrLf & "Source=" & filew.Path & vbCrLf & "Target=" & fileip.Path)
    GBasicGBGlobal_definst.GB.FSystem.Sleep(1000)
  End Sub


  '*****************************************************
  'Desc: Traitement d'une requete d'impression de Tickets (magnetique-code barre ou carte a puce)
  '*****************************************************
  Public Sub RequestEdit(PrinterDriver As GDevice.GPrinterDriver, Request As GDevice.GRequest)
    ' Sends the request until NumberOfPrinted equals Quantity. Each pass sends the job and caches
    ' its result for later duplicates. Unless the request is a specimen, the pass then polls the
    ' INPROCESS file every 250 ms until a final status, a cancellation or a wait-for-printer
    ' response appears. The outer loop ends only when the counts match or one of its exits is
    ' taken.
    Dim Status As GDevice.GDeclaration.ERequestStatus
    Dim strData As String = ""

    Dim rq As New GDevice.GRequest

    Do While Request.NumberOfPrinted <> Request.Quantity

      ' Forcer l'inprocess à attente
      rq.Status = GDevice.GDeclaration.ERequestStatus.EAttente
      ' A duplicate keeps the serial number and data that TreatRequest copied from its original.
      ' Other requests start each pass with them cleared.
      If Not Request.IsDuplicate Then
        Request.ClearSerialAndData()
      End If

      If Request.RequestType = GDevice.GDeclaration.ERequestType.ERTicket Then    'creation d'un ticket
        'si ticket denumerote ou ticket serie
        Status = PrinterDriver.Edit(Request, strData)

        ' These statuses from Edit are not handled as failures. The request is logged and closed
        ' as fully printed with ESuccess, so the polling below is skipped.
        If Status = GDevice.GDeclaration.ERequestStatus.EError Or _
          Status = GDevice.GDeclaration.ERequestStatus.EAttente Or _
          Status = GDevice.GDeclaration.ERequestStatus.ESuccessImmediatePrint Or _
          Status = GDevice.GDeclaration.ERequestStatus.EInProcess Then

          GGDevice.TraceWithRequest(GBasicCS.TraceLevel.WARNING, "RequestEdit Error Wrong Status: " & Status, Request)

          Request.LogMessage = "GTSKPrinting.RequestEdit (1) : " & Request.NumberOfPrinted & "/" & Request.Quantity & " (" & Request.Status & " - " & Request.StatusText & ")"
          Status = GDevice.GDeclaration.ERequestStatus.ESuccess
          Request.Status = Status
          Request.NumberOfPrinted = Request.Quantity
          Request.UpdateInProcess()
        End If

      Else
        ' A request that is not a ticket takes its status from the driver's Cancel call.
        Status = PrinterDriver.Cancel(Request)
      End If

      ' Ajout de la requete courante dans le cache avant de faire les actions de verification
      CacheData.AddToCache(Request)

      ' A specimen is not polled and counts as fully printed at once.
      If Not Request.IsSpecimen Then
        Dim cpterNotFound As Integer = 0

        ' Polls until ESuccess or a wrong reading or writing status appears. cpterNotFound counts
        ' consecutive misses of the INPROCESS file and resets on each hit, so the fourth miss in a
        ' row, after three 250 ms waits, abandons the request.
        Do While Not (Status = GDevice.GDeclaration.ERequestStatus.ESuccess Or Status = GDevice.GDeclaration.ERequestStatus.EWrongTicketReading Or Status = GDevice.GDeclaration.ERequestStatus.EWrongTicketWriting)

          If Not GDeviceGDevGlobal_definst.GDev.FindRequestInProcess(Request.CashDeskCode, Request.Code, Request.LocalPrinterCode, Request.DistantPrinterCode, rq) Then

            cpterNotFound = cpterNotFound + 1
            Dim reqFile As String = Request.GetFileName("PRINT\INPROCESS")
            ' sortir car risque de boucle infinie
            If cpterNotFound > 3 Then
              Trace(GBasicCS.TraceLevel.WARNING, String.Format("RequestEdit: Request <{0}> not found - Aborting", reqFile))
              Exit Sub
            End If
            Trace(GBasicCS.TraceLevel.WARNING, String.Format("RequestEdit: Request <{0}> not found count={1}", reqFile, cpterNotFound))
          Else
            cpterNotFound = 0
            Status = rq.Status
            ' ECanceled and EWaitPrinterResponse leave the polling without a final status, and the
            ' checks after the loop handle them.
            If Status = GDevice.GDeclaration.ERequestStatus.ECanceled Or Status = GDevice.GDeclaration.ERequestStatus.EWaitPrinterResponse Then
              If Status = GDevice.GDeclaration.ERequestStatus.EWaitPrinterResponse AndAlso Not Request.IsDuplicate Then
                Request.ClearSerialAndData()
              End If
              Exit Do
            End If
          End If

          GBasicGBGlobal_definst.GB.FSystem.Sleep(250)
          ' DoEvents keeps the form's messages processed while this method polls.
          System.Windows.Forms.Application.DoEvents()

        Loop

        ' A wrong reading or writing becomes success only when the INPROCESS file reports
        ' ESuccessImmediatePrint. In that case the serial number from that file is taken over.
        If Status = GDevice.GDeclaration.ERequestStatus.EWrongTicketReading Or Status = GDevice.GDeclaration.ERequestStatus.EWrongTicketWriting Then
          If GDeviceGDevGlobal_definst.GDev.FindRequestInProcess(Request.CashDeskCode, Request.Code, Request.LocalPrinterCode, Request.DistantPrinterCode, rq) Then
            If rq.Status = GDevice.GDeclaration.ERequestStatus.ESuccessImmediatePrint Then
              Request.LogMessage = "GTSKPrinting.RequestEdit (2) : " & rq.NumberOfPrinted & "/" & rq.Quantity & " (" & rq.Status & " - " & rq.StatusText & ")"
              Status = rq.Status
              Request.Status = GDevice.GDeclaration.ERequestStatus.ESuccess
              Request.SerialNumber.Value = rq.SerialNumber.Value
              Request.UpdateInProcess()
              Status = Request.Status
            End If
          End If
        End If

        ' A cancellation ends the request. It is counted complete and marked ESuccess in memory,
        ' and its INPROCESS file is deleted rather than updated.
        If Status = GDevice.GDeclaration.ERequestStatus.ECanceled Then
          Request.NumberOfPrinted = Request.Quantity
          Request.Status = GDevice.GDeclaration.ERequestStatus.ESuccess
          Request.DeleteInProcess(False)
          Exit Sub
        End If

      Else  '2eme id il était SPE ==> ne pas prendre en charge
        Request.NumberOfPrinted = Request.Quantity
      End If

      ' Only a request whose count is complete and whose INPROCESS state was waiting for the
      ' printer is written back as ESuccess here. rq.Status is reset to EAttente at the start of
      ' each pass, so a specimen never matches.
      If Request.Quantity = Request.NumberOfPrinted And rq.Status = GDevice.GDeclaration.ERequestStatus.EWaitPrinterResponse Then
        Request.LogMessage = "GTSKPrinting.RequestEdit (3) : " & Request.NumberOfPrinted & "/" & Request.Quantity & " (" & Request.Status & " - " & Request.StatusText & ")"
        Request.Status = GDevice.GDeclaration.ERequestStatus.ESuccess
        Request.UpdateInProcess()
        Exit Do
      End If

    Loop

    ' ajout des données sorties de la lecture transaction
    If bSaveRequest Then
      ' strData holds what the last Edit call returned.
      Request.AddTraceData("Send:" & strData)
    End If

  End Sub

  'lecture du serial number
  Public Sub RequestGetSerialNumber(PrinterDriver As GDevice.GPrinterDriver, Request As GDevice.GRequest)
    ' Follows the same send-then-poll pattern as RequestEdit to read a serial number. A driver
    ' without read-permission support closes the request at once through NotImplemented.
    Dim mReadPermission = TryCast(PrinterDriver, GDevice.IPrinterReadPermission)
    If mReadPermission Is Nothing Then
      NotImplemented(Request)
      Exit Sub
    End If

    Dim bOk As Boolean
    Dim rq As New GDevice.GRequest()
    bOk = True

    Dim Status As GDevice.GDeclaration.ERequestStatus

    Do While Request.NumberOfPrinted <> Request.Quantity
      rq.Status = GDevice.GDeclaration.ERequestStatus.EAttente
      Request.ClearSerialAndData()

      bOk = mReadPermission.GetSerialNumber(Request)
      If Not Request.IsSpecimen Then
        ' A False return from GetSerialNumber is mapped to EDuplicate, which is not a final
        ' status, so the code polls the INPROCESS file instead of using the request's own status.
        Status = IIf(bOk, Request.Status, GDevice.GDeclaration.ERequestStatus.EDuplicate)
        ' There is no miss counter here, unlike RequestEdit. The first failed INPROCESS lookup
        ' ends the polling, and Status then takes whatever rq still held.
        Do While Not (Status = GDevice.GDeclaration.ERequestStatus.ESuccess Or Status = GDevice.GDeclaration.ERequestStatus.EWrongTicketReading)
          bOk = GDeviceGDevGlobal_definst.GDev.FindRequestInProcess(Request.CashDeskCode, Request.Code, Request.LocalPrinterCode, Request.DistantPrinterCode, rq)
          Status = rq.Status
          If Not bOk Or Status = GDevice.GDeclaration.ERequestStatus.ECanceled Or _
            Status = GDevice.GDeclaration.ERequestStatus.EWaitPrinterResponse Then
            Exit Do
          End If
          GBasicGBGlobal_definst.GB.FSystem.Sleep(250)
          System.Windows.Forms.Application.DoEvents()
        Loop

        ' EWrongTicketReading becomes ESuccessImmediatePrint only in the local status, and the
        ' request itself is not updated here.
        If Status = GDevice.GDeclaration.ERequestStatus.EWrongTicketReading Then
          bOk = GDeviceGDevGlobal_definst.GDev.FindRequestInProcess(Request.CashDeskCode, Request.Code, Request.LocalPrinterCode, Request.DistantPrinterCode, rq)
          If bOk Then
            If rq.Status = GDevice.GDeclaration.ERequestStatus.ESuccessImmediatePrint Then
              Status = rq.Status
            End If
          End If
        End If

        If Status = GDevice.GDeclaration.ERequestStatus.ECanceled Then
          Request.NumberOfPrinted = Request.Quantity
        End If
      Else
        Request.NumberOfPrinted = Request.Quantity
      End If

      ' Same closing rule as in RequestEdit: a completed count with a wait-for-printer state in
      ' INPROCESS is written back as ESuccess.
      If Request.Quantity = Request.NumberOfPrinted And rq.Status = GDevice.GDeclaration.ERequestStatus.EWaitPrinterResponse Then
        Request.LogMessage = "GTSKPrinting.RequestGetSerialNumber (1) : " & Request.NumberOfPrinted & "/" & Request.Quantity & " (" & Request.Status & " - " & Request.StatusText & ")"
        Request.Status = GDevice.GDeclaration.ERequestStatus.ESuccess
        Request.UpdateInProcess()
        Exit Do
      End If

    Loop

  End Sub

  ''' <summary>
  ''' Closes a request that the driver cannot handle as successful with its full count and writes
  ''' that to the INPROCESS file, so the request does not stay open.
  ''' </summary>
  Private Sub NotImplemented(Request As GDevice.GRequest)
    Request.Status = GDevice.GDeclaration.ERequestStatus.ESuccess
    Request.NumberOfPrinted = Request.Quantity
    Request.UpdateInProcess()
  End Sub

  ''' <summary>
  ''' A single read without polling, after which the result the driver left in the request is
  ''' written to INPROCESS.
  ''' </summary>
  Private Sub RequestReadPermission(PrinterDriver As GDevice.GPrinterDriver, Request As GDevice.GRequest)
    Dim mReadPermission = TryCast(PrinterDriver, GDevice.IPrinterReadPermission)
    If mReadPermission Is Nothing Then
      NotImplemented(Request)
      Exit Sub
    End If

    Request.ClearSerialAndData()
    mReadPermission.ReadPermission(Request)
    Request.UpdateInProcess()
  End Sub

  'retrait d'un ticket 
  Public Sub RequestRecycle(PrinterDriver As GDevice.GPrinterDriver, Request As GDevice.GRequest)
    Dim mRecycle = TryCast(PrinterDriver, GDevice.IPrinterRecycle)
    If mRecycle Is Nothing Then
      NotImplemented(Request)
      Exit Sub
    End If
    ' The driver call does the whole job, and this method writes no status itself.
    mRecycle.Recycle(Request)
  End Sub


  'lecture des data sur un ticket
  Public Sub RequestRentalRead(PrinterDriver As GDevice.GPrinterDriver, Request As GDevice.GRequest)
    Dim mRentalDriver = TryCast(PrinterDriver, GDevice.IPrinterRental)
    If mRentalDriver Is Nothing Then
      NotImplemented(Request)
      Exit Sub
    End If
    ' The driver call does the whole job, and this method writes no status itself.
    mRentalDriver.RentalRead(Request)
  End Sub

  ' Génération ou Mise à bas d'un ticket de location,
  ' ajout ou confiscation d'heures de prépaiement.
  Public Sub RequestRentalWrite(PrinterDriver As GDevice.GPrinterDriver, Request As GDevice.GRequest)
    ' Repeats RentalWrite until the count is complete and polls the INPROCESS file every 250 ms
    ' after each write. A lookup miss, a cancellation or a wait-for-printer response ends the
    ' polling. Only a cancellation marks the count complete, so otherwise the outer loop writes
    ' again while the count is still short.
    Dim mRentalDriver = TryCast(PrinterDriver, GDevice.IPrinterRental)
    If mRentalDriver Is Nothing Then
      NotImplemented(Request)
      Exit Sub
    End If

    Dim Status As GDevice.GDeclaration.ERequestStatus
    Dim rq As New GDevice.GRequest

    Do While Request.NumberOfPrinted <> Request.Quantity

      Status = mRentalDriver.RentalWrite(Request)

      Do While Not (Status = GDevice.GDeclaration.ERequestStatus.ESuccess Or _
                         Status = GDevice.GDeclaration.ERequestStatus.EWrongTicketReading)
        'bouclage sur le statut jusqu'a retour impression
        Dim bFound As Boolean = GDeviceGDevGlobal_definst.GDev.FindRequestInProcess(Request.CashDeskCode, Request.Code, Request.LocalPrinterCode, Request.DistantPrinterCode, rq)
        Status = rq.Status
        If Not bFound _
            Or Status = GDevice.GDeclaration.ERequestStatus.ECanceled _
            Or Status = GDevice.GDeclaration.ERequestStatus.EWaitPrinterResponse Then
          Exit Do
        End If

        ' There is no DoEvents call in this loop, so the form's messages are not processed while
        ' it polls.
        GBasicGBGlobal_definst.GB.FSystem.Sleep(250)
      Loop

      If Status = GDevice.GDeclaration.ERequestStatus.ECanceled Then
        Request.NumberOfPrinted = Request.Quantity
      End If
    Loop
  End Sub


  'traitement monetic
  Public Sub RequestTreatMonetic(PrinterDriver As GDevice.GPrinterDriver, Request As GDevice.GRequest)
    Dim mMoneticDriver = TryCast(PrinterDriver, GDevice.IPrinterMonetic)
    If mMoneticDriver Is Nothing Then
      NotImplemented(Request)
      Exit Sub
    End If

    ' The driver call does the whole job, and this method writes no status itself.
    mMoneticDriver.TreatMonetic(Request)
  End Sub


  ''' <summary>
  ''' Runs once at start-up over PRINT\INPROCESS. Requests left in one of the listed non-final
  ''' statuses are traced and rewritten as ESuccess with full count. Requests in any other status
  ''' are left as they are, and files that FindRequest cannot read are deleted, with any delete
  ''' error ignored.
  ''' </summary>
  Private Sub CheckOldRequest()
    For Each FileName As String In Directory.GetFiles(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GLocalPath, "PRINT\INPROCESS"))
      'créer object demande
      Dim oReq As New GDevice.GRequest
      'lecture du fichier de requete correspondante au fichier "INPROCESS" detecte
      If GDeviceGDevGlobal_definst.GDev.FindRequest(FileName, oReq) Then
        Select Case oReq.Status
          Case GDevice.GDeclaration.ERequestStatus.EError, _
               GDevice.GDeclaration.ERequestStatus.EAttente, _
               GDevice.GDeclaration.ERequestStatus.ESuccessImmediatePrint, _
               GDevice.GDeclaration.ERequestStatus.EInProcess, _
               GDevice.GDeclaration.ERequestStatus.ECanceled, _
               GDevice.GDeclaration.ERequestStatus.EWaitPrinterResponse
            GGDevice.TraceWithRequest(GBasicCS.TraceLevel.WARNING, "CheckOldRequest Terminate Request " & oReq.BuildFileName & " (" & oReq.Status & ") - " & oReq.NumberOfPrinted & "/" & oReq.Quantity & " <" & oReq.StatusText & ">", oReq)
            oReq.Status = GDevice.GDeclaration.ERequestStatus.ESuccess
            oReq.NumberOfPrinted = oReq.Quantity
            'mise a jour du fichier d'état de la requete
            oReq.UpdateInProcess()
        End Select
      Else
        Try
          File.Delete(FileName)
        Catch ex As Exception
        End Try
      End If
    Next

  End Sub


  ' retourne l'imprimante à partir du local
  Public Function GetPrinter(ByVal localPrinterCode As Short) As GDevice.GPrinterDriver
    ' A linear search that returns the first driver with a matching local printer code, or
    ' Nothing.
    For Each pd As GDevice.GPrinterDriver In _printers
      If pd.Printer.LocalPrinterCode = localPrinterCode Then
        Return pd
      End If
    Next

    Return Nothing
  End Function

  'cache de l'etat d'impression d'une requete (evite de refaire une demande d'impression de ticket en pause
  '-> arret du dernier ticket d'une commande
  Private Class CacheData
    Public Sub New(requestType As GDevice.GDeclaration.ERequestType, okPrint As Boolean, serialNumber As String, upid As String)
      Me.RequestType = requestType
      Me.OkPrint = okPrint
      Me.SerialNumber = serialNumber
      Me.Upid = upid
    End Sub

    Public OkPrint As Boolean
    Public SerialNumber As String
    Public Upid As String

    Public RequestType As GDevice.GDeclaration.ERequestType
    ''' <summary>
    ''' Shared by all requests. AddToCache starts a new dictionary at the first request of each
    ''' batch, so lookups find only originals from the current batch.
    ''' </summary>
    Private Shared _cache As New Dictionary(Of String, CacheData)

    Public Shared Sub ResetCache()
      _cache = New Dictionary(Of String, CacheData)
    End Sub

    Public Shared Sub AddToCache(r As GDevice.GRequest)
      ' Duplicates are never stored, so TryGetFromCache can find only originals.
      If r.IsDuplicate() Then
        Return
      End If
      ' A batch position of 1 or lower starts a new batch. BatchNumOrder 1 drops the entries of
      ' the previous batch, while 2 keeps them.
      If r.BatchNumOrder <= 1 Then                'Si -1 , 0 ou 1
        ResetCache()
        DMain.Trace(GBasicCS.TraceLevel.DEBUG, "Reset Cache")
      End If

      Dim okPrint As Boolean
      Select Case r.Status
        ' A wrong ticket reading or writing still counts as a successful print when a duplicate is
        ' settled.
        Case GDevice.GDeclaration.ERequestStatus.ESuccess, _
             GDevice.GDeclaration.ERequestStatus.EWrongTicketWriting, _
             GDevice.GDeclaration.ERequestStatus.EWrongTicketReading
          okPrint = True
        Case Else
          okPrint = False
      End Select

      Dim upid As String = String.Empty
      If r.RTicketsCodes IsNot Nothing Then
        If r.RTicketsCodes.Count > 0 Then
          If Not String.IsNullOrEmpty(r.RTicketsCodes(1).PermissionSerialNumber) Then
            upid = r.RTicketsCodes(1).PermissionSerialNumber
          End If
        End If
      End If

      Dim msg As String = _
        "Type=" & r.RequestType.ToString() & _
        " Code=" & r.Code.Value & _
        " OkPrint=" & okPrint & _
        " SerialNumber=" & r.SerialNumber.Value & _
        " UPID=" & upid
      Dim cache As CacheData = Nothing
      ' An existing entry is updated in place, and its RequestType keeps the value from the first
      ' add.
      If _cache.TryGetValue(r.Code.Value, cache) Then
        With cache
          .OkPrint = okPrint
          .SerialNumber = r.SerialNumber.Value
          .Upid = upid
        End With
        DMain.Trace(GBasicCS.TraceLevel.DEBUG, "UpdateCache : " & msg)
        Return
      End If

      ' A failing Add is only traced at debug level, so the request goes on without a cache entry.
      Try
        _cache.Add(r.Code.Value, New CacheData(r.RequestType, okPrint, r.SerialNumber.Value, upid))
        DMain.Trace(GBasicCS.TraceLevel.DEBUG, "AddToCache : " & msg)
      Catch ex As Exception
        DMain.Trace(GBasicCS.TraceLevel.DEBUG, "AddToCache failed! Code=" & r.Code.Value & vbCrLf & ex.ToString())
      End Try
    End Sub

    Public Shared Function TryGetFromCache(r As GDevice.GRequest, ByRef data As CacheData) As Boolean
      Dim code As String = r.Code.Value
      ' Only codes ending in -D are looked up, under the code without that suffix, so "A123-D"
      ' looks for "A123".
      If Not code.EndsWith("-D") Then
        Return False
      End If
      code = code.Substring(0, code.Length - 2)
      If _cache.TryGetValue(code, data) Then
        DMain.Trace(GBasicCS.TraceLevel.DEBUG, _
           "Found in cache : Type=" & r.RequestType.ToString() & " Code=" & code & _
           " OkPrint=" & data.OkPrint & " SerialNumber=" & data.SerialNumber & " UPID=" & data.Upid)
        Return True
      Else
        DMain.Trace(GBasicCS.TraceLevel.DEBUG, "Not found in cache : Code=" & code)
        Return False
      End If
    End Function
  End Class

End Module
