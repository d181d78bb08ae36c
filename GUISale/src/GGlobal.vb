' Starts the sale GUI: the command line selects sale, adjustment or configuration mode and its
' options. The shared UI object is created and initialised, then the mode's connection steps run
' before the main sale form or the configuration dialog. The module-level fields are shared state:
' main fills UI, GDCompanyCode and GDCDMCode before ConnectAdjust or ConnectConfig read them, and
' those routines load SConfig, MTape and SOperation. Helpers for the paper stock dialogs, SQL IN
' clauses and log lines are also here.
Option Strict Off
Option Explicit On 
Imports Microsoft.VisualBasic.Compatibility
Friend Module GGlobal
#Region "Constantes"
    Public Const SNCODE As String = "CTNUM"
    Public Const PIDCODE As String = "UPID"
    Public Const PSERNUM As String = "PSRNM"
    ''' <summary>
    ''' Mode keywords compared with the first command-line word; the adjpos keyword keeps its colon
    ''' because its payload follows it directly.
    ''' </summary>
    Private Const CSALEMODE As String = "sale"
    Private Const CSALENOCAREMODE As String = "salenocare"
    Private Const CCASHDESKCONNECTION As String = "cashdeskconnection"
    Private Const CADJMODE As String = "adj"
    Private Const CCONFIGMODE As String = "config"
    Private Const CADJPOSMODE As String = "adjpos:"
    Private Const CDIRECTRENTAL As String = "directrental"
    Private Const CQUERYRENTAL As String = "queryrental"
#End Region
    ''' <summary>
    ''' The ordinal of each member is the message number looked up by FindMsg, so reordering the
    ''' members changes which texts are shown.
    ''' </summary>
    Private Enum ELabel
        HSH2ServerNoAnswer_1
        HSH2ServerNoAnswer_2
    End Enum

    ''' <summary>
    ''' Reads message text from message group 83, using the enum value as the number within that
    ''' group.
    ''' </summary>
    Private Function FindMsg(ByVal num As ELabel) As String
        Return MMessage.FindMessage(83, num)
    End Function

#Region "Variables"
    Public UI As GGUISale
    Public MMessage As GBasic.GMMessage
    Public Config As GBasic.GConfig
    Public MDB As GBasic.GMDBDAO
    Public SMFreeTime As GSMFreeTime
    Public SMRental As GSMRental
    Public SMClient As GSMClient
    Public SMMagCard As GSMMagCard
    Public SMTemposki As GSMTemposki
    Public SMPhoto As GSMPhoto
    Public SMPT As GSMPT
    Public SMDisplay As GSMDisplay
    Public SMOrder As GSMOrder
    Public SMAutoPrint As GSMAutoPrint
    Public SMReportControl As GSMReportControl
    Public SMSDControl As GSMSDControl
    Public SMStock As GSMStock
    Public SConfig As GSConfig
    ''' <summary>
    ''' Reset to False at each start of main and set True only just before ConnectConfig runs in
    ''' configuration mode.
    ''' </summary>
    Public ConfigFromGD As Boolean

    ''' <summary>
    ''' Set True at the start of ConnectAdjust, before any of its parsing or connection steps can
    ''' fail.
    ''' </summary>
    Public OpenAdj As Boolean
    ''' <summary>
    ''' Cleared before each display of the stock form in ShowPaperConso.
    ''' </summary>
    Public PaperAppro As Boolean
    Public ApplicationTitle As String
    Public bTestPerformanceMode As Boolean
#End Region
    Public MGUISale As New GMGUISale
    Public SOperation As New GSale.GSOperation
    Public MTape As New GMTape
    Public MSCashStateControl As New GMSCashStateControl
    Public SCashStateControl As New GSCashStateControl
    Public MSCashDesk As New GMSCashDesk
    Public SCashDesk As New GSCashdesk
    ''' <summary>
    ''' Filled from the command line in configuration mode and read by ConnectConfig.
    ''' </summary>
    Public GDCompanyCode As New GBasic.GBString
    Public GDCDMCode As New GBasic.GBString

    Public ServerManagers As New List(Of GBasic.IServerManager)
    Public Sub main()
        Dim strCommand As String
        Dim strSaleMode As String
        Dim strCashdeskConnection As String
        Dim intBlankPost As Short
        Dim strTemp As String
        Dim intBlankPost2 As Short
        Dim strAdjPos As String = ""

        ' The exception handler and visual style settings are applied before any form is created,
        ' because they must precede the first window.
        GBasicCS.HandleException.ActivateExceptionHandler()
        UpgradeSupport.InitUpgradeSupport()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        Try
            ConfigFromGD = False
            'Verifie si l'application n'est pas déjà lancée
            If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
                ' Reached when UBound is above zero, meaning two or more processes share this
                ' process's name, this one included.
                MsgBox("Impossible de lancer deux fois ce module", MsgBoxStyle.OkOnly, "Lancement du module refusé")
                Exit Sub
            End If

            UI = New GGUISale

            strCommand = Trim(Command())

            strSaleMode = ""
            strCashdeskConnection = ""
            ' For "config C1 M2", Mid from position 8 skips "config " and gives "C1 M2". Company
            ' becomes "C1" and model "M2"; with "config C1" the model stays empty. strCommand is
            ' cut to six characters so the Select matches the config case.
            If Left(strCommand, 6) = CCONFIGMODE Then
                strTemp = Mid(strCommand, 8)
                intBlankPost2 = InStr(1, strTemp, " ")
                If intBlankPost2 Then
                    GDCompanyCode.Value = Left(strTemp, intBlankPost2 - 1)
                    GDCDMCode.Value = Mid(strTemp, intBlankPost2 + 1, Len(strTemp))
                Else
                    GDCompanyCode.Value = Left(strTemp, Len(strTemp))
                    GDCDMCode.Value = ""
                End If
                strCommand = Left(strCommand, 6)
            ElseIf Left(strCommand, Len(CADJPOSMODE)) = CADJPOSMODE Then
                ' Everything after the colon is kept as the adjustment payload, and the command is
                ' reduced to the bare keyword.
                strAdjPos = Mid(strCommand, Len(CADJPOSMODE) + 1)
                strCommand = Left(strCommand, Len(CADJPOSMODE))
            Else

                ' Uses the untrimmed Command() text. For "sale cashdeskconnection" the mode
                ' becomes "sale" and the rest becomes "cashdeskconnection", which then turns on
                ' CashdeskConnection at the check below. Without a space, the whole trimmed
                ' command remains the mode.
                intBlankPost = InStr(1, Command(), " ")
                If intBlankPost Then
                    strCommand = Left(Command(), intBlankPost - 1)
                    strCashdeskConnection = Mid(Command(), intBlankPost + 1, Len(Command()) - intBlankPost)
                End If
            End If

            ' Unknown or empty commands fall through to plain sale mode.
            Select Case strCommand

                Case "testperf"
                    UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale
                    UI.NoCare = True
                    bTestPerformanceMode = True
                Case CSALEMODE
                    UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale
                Case CSALENOCAREMODE
                    UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale
                    UI.NoCare = True
                Case CDIRECTRENTAL
                    UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale
                    UI.Rental = True
                    UI.SQuery = False
                Case CQUERYRENTAL
                    UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale
                    UI.Rental = True
                    UI.SQuery = True
                Case CCASHDESKCONNECTION
                    UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale
                    UI.CashdeskConnection = True
                ' Both keywords select adjustment mode. When adjpos has a non-empty payload,
                ' ConnectAdjust runs instead of the two adjustment dialogs.
                Case CADJMODE, CADJPOSMODE
                    UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj
                Case CCONFIGMODE
                    UI.CurrentMode = GDeclaration.EUISaleMode.EUISMConfig
                Case Else
                    UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale
            End Select
            If strCashdeskConnection = CCASHDESKCONNECTION Then
                UI.CashdeskConnection = True
            End If

            ' If UI initialisation fails, only the splash screen is closed before startup ends.
            If Not UI.Init(False) Then
                UpgradeSupport.GUIGUIGlobal_definst.GU.UnloadSplash()
                Exit Sub
            End If

            If strAdjPos <> String.Empty Then
                UpgradeSupport.GUIGUIGlobal_definst.GU.UnloadSplash()
                ConnectAdjust(strAdjPos)
            ElseIf UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale Then
                ' Modes with NoCare skip starting task printing, and each later stop call is
                ' guarded the same way so it only stops what was started.
                If UI.NoCare = False Then
                    If GDevice.GTskPrinting.StartTskPrinting() = False Then
                        UpgradeSupport.GUIGUIGlobal_definst.GU.UnloadSplash()
                        Exit Sub
                    End If
                End If

                ' Readers are initialised before the connection dialog; every later early exit in
                ' this branch disposes them again.
                If Not GDriverFactory.GReaderFactory.InitReaders() Then
                    UpgradeSupport.GUIGUIGlobal_definst.GU.UnloadSplash()
                    GUI.GErrorMessage.Display(UpgradeSupport.GDeviceGDevGlobal_definst.GDev.Error, True, "", "", Nothing)
                    Exit Sub
                End If

                Dim frmCnct As New frmConnect
                UpgradeSupport.GUIGUIGlobal_definst.GU.UnloadSplash()
                If frmCnct.ShowConnect() <> DialogResult.OK Then
                    If UI.NoCare = False Then
                        GDevice.GTskPrinting.StopTskPrinting(False)
                    End If

                    GDriverFactory.GReaderFactory.DisposeReaders()
                    Exit Sub
                End If

                'Si l'access control est chargé et que l'on est en maintenance sur les serveurs d'access control, alors on ne doit pas ouvrir P2000.
                Dim AccessControl As GSDControl.GAccessControl = GSDControl.GAccessControl.CurrentAccessControl
                ' The online check repeats while the server answers negatively and the user picks
                ' Retry. Cancel leaves the loop with vw.Value still False.
                If AccessControl IsNot Nothing AndAlso AccessControl.IsAccessControlFeatureSupported( _
                        GSDControl.GAccessControl.AccessControlFeaturesEnum.ServerOnline) Then
                    Dim vw As GSDControl.ValidationView
                    Do
                        vw = AccessControl.CheckOnlineServer(UI.Company.Code.Value)
                    Loop While Not vw.Value AndAlso _
                        MsgBox(UpgradeSupport.GBasicGBGlobal_definst.GB.Error.message.Message + " : " + UpgradeSupport.GBasicGBGlobal_definst.GB.Error.Info, MsgBoxStyle.RetryCancel) <> MsgBoxResult.Cancel
                    ' After a failed check the user chooses: No abandons startup and releases
                    ' printing and readers, while Yes continues to the sale form anyway.
                    If Not vw.Value AndAlso _
                        MsgBox(FindMsg(ELabel.HSH2ServerNoAnswer_1) + vbNewLine + _
                                   FindMsg(ELabel.HSH2ServerNoAnswer_2), MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        If UI.NoCare = False Then
                            GDevice.GTskPrinting.StopTskPrinting(False)
                        End If

                        GDriverFactory.GReaderFactory.DisposeReaders()
                        Exit Sub
                    End If
                End If

                ' Application.Run blocks until the sale form closes, so main returns only after
                ' the session ends.
                Application.Run(frmSale.DefInstance)

            ElseIf UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj Then
                ' The connection dialog and the adjustment dialog must both return OK before the
                ' sale form runs.
                Dim frmCnct As New frmConnectAdj
                UpgradeSupport.GUIGUIGlobal_definst.GU.UnloadSplash()
                If frmCnct.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If

                Dim fAdj As New frmAdjustment
                If fAdj.ShowDialog() <> DialogResult.OK Then
                    Exit Sub
                End If

                Application.Run(frmSale.DefInstance)

            ElseIf UI.CurrentMode = GDeclaration.EUISaleMode.EUISMConfig Then
                UpgradeSupport.GUIGUIGlobal_definst.GU.UnloadSplash()
                ConfigFromGD = True
                ConnectConfig()
            End If
        Finally
            ' Runs on every exit path, including each early Exit Sub above.
            Skidata.Internationalization.ResourceFileManager.MyInstance.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' The parameter starts with a two-digit length and a user ID of that length, then
    ''' hyphen-separated fields: login, date as yyyyMMdd, company, cash desk, cashier, operation and
    ''' location code. For "03U01LOG-…", lenUserID is 3, the user ID is "U01" and the rest is
    ''' "LOG-…". The connection steps then run as a chain where each runs only if the previous one
    ''' succeeded.
    ''' </summary>
    Private Sub ConnectAdjust(ByVal strParam As String)
        Dim Login As New GBasic.GBString
        Dim Ok As Boolean
        Dim OpDate As New GBasic.GBDate
        Dim CashdeskCode As New GBasic.GBString
        Dim CashierCode As New GBasic.GBString
        Dim operCode As New GBasic.GBString
        Dim CashierCodes As New Collection
        Dim CashDesks As New Collection
        Dim CashdeskCodes As New Collection
        Dim CDMCodes As New Collection
        Dim strResult As String = ""
        Dim bDisco As Boolean
        Dim SaleFailed As Boolean
        Dim OpLocCode As Short
        Dim strUserID As GBasic.GBString = New GBasic.GBString

        OpenAdj = True

        ' recupere le userID
        Dim lenUserID As Short
        lenUserID = CShort(Val(Left(strParam, 2)))
        strUserID.Value = Mid(strParam, 3, lenUserID)

        ' recupere la chaine restante
        strParam = Mid(strParam, lenUserID + 3)

        Dim arrStrParam() As String = strParam.Split(New Char() {"-"c})
        ' Fewer than seven fields end the routine silently with no message; fields after the
        ' seventh are ignored.
        If arrStrParam.GetUpperBound(0) + 1 < 7 Then
            Exit Sub
        End If

        Login.Value = arrStrParam(0)
        ' Year comes from the first four characters, month from characters 5–6 and day from the
        ' last two.
        OpDate.Value = DateSerial(CInt(Val(Left(arrStrParam(1), 4))), CInt(Val(Mid(arrStrParam(1), 5, 2))), CInt(Val(Right(arrStrParam(1), 2))))
        UI.CompanyCode.Value = arrStrParam(2)
        CashdeskCode.Value = arrStrParam(3)
        CashierCode.Value = arrStrParam(4)
        operCode.Value = arrStrParam(5)
        OpLocCode = CShort(Val(arrStrParam(6)))

        Ok = UpgradeSupport.GDataGDGlobal_definst.GD.FindCompany(UI.CompanyCode, UI.Company)

        If Ok Then
            Ok = UpgradeSupport.GDataGDGlobal_definst.GD.Connect(UI.CompanyCode, Login, strUserID, True, UI.Cashier, UI.CashDesk)
        End If
        If Ok Then
            Ok = UpgradeSupport.GSaleGSLGlobal_definst.GSL.GetSCashState(UI.CompanyCode, OpDate, CashdeskCode, CashierCode, operCode, OpLocCode)
            ' SaleFailed selects which error object is shown. Cash state and lock failures show
            ' the sale layer error; the model lookup after a successful lock resets it to False,
            ' so its failure shows the data layer error.
            SaleFailed = Not Ok
        End If
        If Ok Then
            Ok = UpgradeSupport.GSaleGSLGlobal_definst.GSL.LockDatabase
            SaleFailed = Not Ok
        End If
        If Ok Then
            Ok = UpgradeSupport.GDataGDGlobal_definst.GD.FindCashDeskModel(UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CompanyCode, UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CashDeskModelCode, UI.CashDeskModel)
        End If

        If Ok Then
            ' Ok is reassigned on the next step, so a failed FindNextOperation only leaves
            ' FirstTransactionCode unset.
            Ok = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindNextOperation(SOperation)
            If Ok Then
                UI.FirstTransactionCode = SOperation.TransactionCode
            End If

            Ok = SConfig.Init(strResult)
            If Ok Then
                Ok = SConfig.LoadSConfig(strResult)
            End If

            If Ok Then Ok = MTape.Load()
        End If

        If Ok Then
            ' bDisco records a successful cash desk connection so the failure path knows to
            ' disconnect.
            Ok = UI.CashDesk.Connect(UI.CashDeskModel, UI.Cashier.Code, 1)
            bDisco = Ok
        End If

        If Ok Then
            UI.CompanyLabel.Value = UI.Company.Name.Value
            ' Blocks until the sale form closes.
            Application.Run(frmSale.DefInstance)
        Else
            If SaleFailed Then
                GUI.GErrorMessage.Display(UpgradeSupport.GSaleGSLGlobal_definst.GSL.Error, True, "", "", Nothing)
            Else
                GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
            End If
            ' Unlock is called on every failure path, even when the lock was never taken.
            UpgradeSupport.GSaleGSLGlobal_definst.GSL.UnLockDatabase()
            If bDisco Then
                UI.CashDesk.Disconnect(1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the company from the command-line code. When a cash desk model code was also given, it
    ''' connects a cash desk using the placeholder code "UNKNW" for both desk and cashier.
    ''' Configuration and tape loading run in either case. main ignores the returned result.
    ''' </summary>
    Private Function ConnectConfig() As Boolean
        Dim Ok As Boolean
        Dim strResult As String = ""
        Dim bDisco As Boolean
        Ok = True

        UI.CompanyCode.Value = GDCompanyCode.Value
        Ok = UpgradeSupport.GDataGDGlobal_definst.GD.FindCompany(UI.CompanyCode, UI.Company)

        ' The ticket company code is set even when the company lookup failed.
        SOperation.TicketCompanyCode.Value = GDCompanyCode.Value

        If Ok AndAlso GDCDMCode.Value <> "" Then
            Ok = UpgradeSupport.GDataGDGlobal_definst.GD.FindCashDeskModel(GDCompanyCode, GDCDMCode, UI.CashDeskModel)

            If Ok Then
                UI.CashDesk.Code.Value = "UNKNW"
                UI.CashDesk.CompanyCode.Value = GDCompanyCode.Value
                UI.Cashier.Code.Value = "UNKNW"
                Ok = UI.CashDesk.Connect(UI.CashDeskModel, UI.Cashier.Code, 1)

                bDisco = Ok
            End If
        End If


        If Ok Then Ok = SConfig.Init(strResult)
        If Ok Then Ok = SConfig.LoadSConfig(strResult)
        If Ok Then Ok = MTape.Load()

        If Ok Then
            Dim frmConfig As New frmConfig
            frmConfig.ShowDialog()
        Else
            ' Any failure, including configuration or tape loading, is reported through the data
            ' layer error.
            GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
            Ok = False
        End If

        ' Disconnects after the configuration dialog closes or after a failure, but only when the
        ' connection was made.
        If bDisco Then
            UI.CashDesk.Disconnect(1)
        End If

        Return Ok
    End Function

    ''' <summary>
    ''' Alternates between the control-stock form and the stock form. When starting with control,
    ''' the stock form opens only if the control form asks for it, positioned at the first
    ''' difference it found. The stock form sends the loop back to control when its
    ''' bShowControlStock flag is set, and the loop ends when either form declines.
    ''' </summary>
    Public Sub ShowPaperConso(ByVal bStartWithControl As Boolean)
        Dim intStartIndex As Integer
        Do
            If bStartWithControl Then
                Dim frmStrt As New frmControlStock()
                frmStrt.InitControlStock()
                If frmStrt.bShowfrmStock Then
                    bStartWithControl = False
                    intStartIndex = frmStrt.FirstDifference
                    frmStrt = Nothing
                Else
                    Exit Do
                End If
            Else
                PaperAppro = False
                Dim frm As New frmStock
                ' Starts at 0 when entered without control, otherwise at the first difference from
                ' the control form.
                frm.PaperConsoListIndex = CShort(intStartIndex)
                frm.ShowDialog()
                If Not frm.bShowControlStock Then
                    Exit Do
                End If
                bStartWithControl = True
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Joins the codes with commas into "ClauseReq IN (…)". String codes are converted with VBtoSQL
    ''' and numeric ones are used as they are. With clause "CODE" and numeric codes 1 and 2, the
    ''' result is "CODE IN (1,2)". A Nothing or empty collection gives an empty string, so callers
    ''' can test for no restriction.
    ''' </summary>
    Public Function LimitationList(ByVal ClauseReq As String, ByVal Codes As GBasic.GCollectionString, ByVal IsString As Boolean) As String
        Dim lstrCriterion As String
        Dim oCodeStr As New GBasic.GBString
        Dim strCodes As String
        Dim i As Short

        If Codes Is Nothing Then
            LimitationList = ""
        Else
            strCodes = ""
            ' The collection is read from index 1 up to Count, and the Short counter limits it to
            ' 32767 items.
            For i = 1 To Codes.Count
                oCodeStr.Value = Codes.Item(i)
                If strCodes <> "" Then
                    strCodes = strCodes + ","
                End If
                If IsString Then
                    strCodes = strCodes & oCodeStr.VBtoSQL
                Else
                    strCodes = strCodes & oCodeStr.Value
                End If
            Next i
            If strCodes <> "" Then
                lstrCriterion = ClauseReq + " IN (" + strCodes + ")"
                LimitationList = lstrCriterion
            Else
                LimitationList = ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Formats with String.Format, then passes the result to the single-string overload.
    ''' </summary>
    Public Sub LogMsg(ByVal format As String, ByVal ParamArray params() As Object)
        LogMsg(String.Format(format, params))
    End Sub

    Public Sub LogMsg(ByVal msg As String)
        ' A new logger is opened on guisale.log and disposed for each message, so no file handle
        ' stays open between calls.
        Dim logger As New GBasic.GLogFile

        logger.Init("guisale.log")
        logger.Log(msg, True, True)
        logger.Dispose()
    End Sub
End Module
