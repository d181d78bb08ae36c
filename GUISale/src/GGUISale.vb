' Starts the sale application and holds its shared settings. Init calls each subsystem's Init in
' turn and carries success in one flag, so the first failure skips the steps after it. It then
' binds the configuration to a per-season ini file, reads the message, database and timer
' settings, and checks today's date. It also opens a per-season local database, seeds default tape
' entries and builds the connection string and help path. The constructor must run first, because
' it creates the global Config, MMessage and MDB objects that Init reads through.
Option Strict Off
Option Explicit On

Friend Class GGUISale


    ''' <summary>
    ''' Domain number passed with an Error_Renamed value to MMessage.FindMessage to look up message
    ''' texts.
    ''' </summary>
    Private Const MyDomain As Short = 31

    ''' <summary>
    ''' Values are message indexes within MyDomain. Only ECurrentDateNotOK, ECurrentDateNotOKTitle
    ''' and NotAvailableWhenFrenchFiscalRule are looked up in this class.
    ''' </summary>
    Private Enum Error_Renamed
        ESaleAlreadyStarted = 0
        EGoSaleTitle
        ETSKPrinting
        ECurrentDateNotOKTitle
        ECurrentDateNotOK
        EInitTSKPrinting
        EReaders
        NotAvailableWhenFrenchFiscalRule
    End Enum


    Public Company As New GData.GCompany

    Public CompanyCode As New GBasic.GBString

    Public CompanyLabel As New GBasic.GBString
    '-> General Data for the application

    Public bWithDongle As Boolean

    Public CashDeskModel As New GData.GCashDeskModel

    Public Cashier As New GData.GCashier
    Public SuperCashier As GData.GCashier

    Public CashDesk As New GData.GCashDesk
    ''' <summary>
    ''' Filled from the ini key Database/Message, then made absolute by joining it under G7Path.
    ''' </summary>
    Public PathMessage As String

    ''' <summary>
    ''' Holds the database file name read from the ini, then is replaced with the full path of the
    ''' season's local copy.
    ''' </summary>
    Public DataBaseName As String
    Public NoCare As Boolean
    Public Rental As Boolean

    Public SQuery As Boolean
    Public CashdeskConnection As Boolean

    Public FirstTransactionCode As Integer

    ''' <summary>
    ''' ODBC-style string of DSN, UID and PWD, set near the end of a successful Init.
    ''' </summary>
    Public ConnectGD As String


    Public Help As New GBasic.GMHelp
    '-> Mode of Interaction of Current  SALE

    Public CurrentMode As GDeclaration.EUISaleMode

    Public dtlMoreInfo As String

    ''' <summary>
    ''' Read from Sale/TimerSale in the ini, default 250 when the key is absent.
    ''' </summary>
    Public tmrSaleInterval As Integer

    ''' <summary>
    ''' Read from Sale/CheckAccessControlServer in the ini, default 120 when the key is absent.
    ''' </summary>
    Public IntervalCheckAccessControlServer As Integer

    ''' <summary>
    ''' Runs the full start-up and closes the splash screen at the end.
    ''' </summary>
    Public Function Init() As Boolean
        Return Init(True)
    End Function
    ''' <summary>
    ''' Returns True only when every step succeeds and the French fiscal rule is off. Pass
    ''' closeSplash False to leave the splash open for the caller.
    ''' </summary>
    Public Function Init(ByVal closeSplash As Boolean) As Boolean


        Dim ConfigFile As New GBasic.GBasicFile

        Dim GConfig As New GBasic.GConfig

        Dim Dsn As New GBasic.GDsn

        Dim C As Boolean
        Dim CommonLocalPath As New GBasic.GDirectory
        Dim CommonLocalIniFile As New GBasic.GBasicFile

        ' C holds success so far; each later block is guarded by it, so one failure stops every
        ' step after it.
        C = True
        C = UpgradeSupport.GBasicGBGlobal_definst.GB.Init(True)
        If C Then
            C = UpgradeSupport.GGPLApplication_definst.Init
            If C Then C = UpgradeSupport.GUIGUIGlobal_definst.GU.Init
            ' The splash identity follows the mode: adjustment mode shows the GUIAdj splash, and
            ' every other mode shows GUISale.
            If GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj Then
                UpgradeSupport.GUIGUIGlobal_definst.GU.ShowSplash(GPLApplication.ApplicationEnum.GUIAdj)
            Else
                UpgradeSupport.GUIGUIGlobal_definst.GU.ShowSplash(GPLApplication.ApplicationEnum.GUISale)
            End If
        End If
        If C Then C = UpgradeSupport.GDataGDGlobal_definst.GD.Init
        If C Then C = UpgradeSupport.GDeviceGDevGlobal_definst.GDev.Init
        If C Then C = UpgradeSupport.GReportGRGlobal_definst.GR.Init
        If C Then C = UpgradeSupport.GSaleGSLGlobal_definst.GSL.Init
        If C Then C = UpgradeSupport.GSDControlGSDGlobal_definst.GGSDC.Init
        If C Then C = UpgradeSupport.GWGSDControlGWGSDCGlobal_definst.GWGSDC.Init
        If C Then C = UpgradeSupport.GGCardSystemGCSGlobal_definst.GGCS.Init
        ' These three Init calls return nothing that is checked, so they cannot stop start-up.
        If C Then
            GGlobal.SMPhoto.Init()
            GGlobal.SMPT.Init()
            GGlobal.SMDisplay.Init()
        End If

        If C Then
            ' An empty ActiveSeasonCode fails Init. Otherwise the folder is
            ' GLocalPath\LocalIni\<season>, created when missing.
            If UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode <> "" Then
                CommonLocalPath.Root = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni")
                CommonLocalPath.Root = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(CommonLocalPath.Root, UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode)
                If CommonLocalPath.IsAccessible(True) = False Then
                    C = CommonLocalPath.Create()
                End If
                ConfigFile.Path = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(CommonLocalPath.Root, "GUISale.ini")
                ' On the first run for a season, the shared template LocalIni\GUISale.ini is
                ' copied into the season folder.
                If ConfigFile.IsAccessible(False) = False Then
                    CommonLocalIniFile.Path = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni")
                    CommonLocalIniFile.Path = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(CommonLocalIniFile.Path, "GUISale.ini")

                    C = CommonLocalIniFile.Copy((ConfigFile.Path), True)
                End If
            Else
                C = False
            End If
            ' From here on, every Config read comes from the season-specific ini.
            GGlobal.Config.Init((ConfigFile.Path))
        End If

        If C Then
            ' The Message value is relative; for example, Message=X becomes G7Path joined with X
            ' before MMessage loads it.
            C = GGlobal.Config.ReadString("Database", "Message", "", PathMessage, False)
            If C = False Then
                UpgradeSupport.GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.Ini) & " " & "GUISale.ini", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            End If
            PathMessage = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, PathMessage)
            If C Then
                C = GGlobal.MMessage.Init(PathMessage)
                If C = False Then
                    UpgradeSupport.GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.Message) & " " & "GUISale", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
                End If
            End If
        End If

        ' The date window is enforced in every mode except configuration and adjustment.
        If C AndAlso (Not (GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMConfig) And Not (GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj)) Then
            C = OKDate()
        End If

        If C Then
            ' The database file follows the same per-season pattern as the ini:
            ' GLocalPath\LocalDB\<season>\<name>, copied from LocalDB\<name> when missing.
            C = GGlobal.Config.ReadString("Database", "GUISale", "", DataBaseName, False)

            GGlobal.Config.ReadLong("Sale", "TimerSale", 250, tmrSaleInterval)
            GGlobal.Config.ReadLong("Sale", "CheckAccessControlServer", 120, IntervalCheckAccessControlServer)

            CommonLocalPath.Root = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, "LocalDB")
            CommonLocalPath.Root = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(CommonLocalPath.Root, UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode)
            If CommonLocalPath.IsAccessible(True) = False Then
                C = CommonLocalPath.Create()
            End If
            ConfigFile.Path = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(CommonLocalPath.Root, DataBaseName)
            If ConfigFile.IsAccessible(False) = False Then
                CommonLocalIniFile.Path = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, "LocalDB")
                CommonLocalIniFile.Path = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(CommonLocalIniFile.Path, DataBaseName)
                C = CommonLocalIniFile.Copy((ConfigFile.Path), True)
            End If
            ' From here DataBaseName is the full local path, which MDB.Init and the DSN both use.
            DataBaseName = ConfigFile.Path
            If C Then C = GGlobal.MDB.Init(DataBaseName, False)
            If C = False Then
                UpgradeSupport.GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.Ini) & " " & "GUISale.mdb", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            End If
            If C Then
                ' Registers an Access DSN named GUISale that points at the local database. A
                ' failure is shown as a fatal error and fails Init.
                Dsn.InitAccess("GUISale", DataBaseName)
                C = Dsn.AddNew(False)

                If C = False Then
                    UpgradeSupport.GBasicGBGlobal_definst.GB.Error.Level = GBasic.GDeclaration.EErrorLevel.ELFatal
                    GUI.GErrorMessage.Display(UpgradeSupport.GBasicGBGlobal_definst.GB.Error, True, "", "", Nothing)
                End If

            End If

            ' Seeds the 26 entries only when the table is empty, so later starts add no
            ' duplicates. Key codes 65 to 90 are the character codes of A to Z, matching each
            ' label, all with Shift 2.
            If (C And GGlobal.MTape.CountTapeOther() = 0) Then
                AddNewTapeOther(65, 2, "CTRL+A")
                AddNewTapeOther(66, 2, "CTRL+B")
                AddNewTapeOther(67, 2, "CTRL+C")
                AddNewTapeOther(68, 2, "CTRL+D")
                AddNewTapeOther(69, 2, "CTRL+E")
                AddNewTapeOther(70, 2, "CTRL+F")
                AddNewTapeOther(71, 2, "CTRL+G")
                AddNewTapeOther(72, 2, "CTRL+H")
                AddNewTapeOther(73, 2, "CTRL+I")
                AddNewTapeOther(74, 2, "CTRL+J")
                AddNewTapeOther(75, 2, "CTRL+K")
                AddNewTapeOther(76, 2, "CTRL+L")
                AddNewTapeOther(77, 2, "CTRL+M")
                AddNewTapeOther(78, 2, "CTRL+N")
                AddNewTapeOther(79, 2, "CTRL+O")
                AddNewTapeOther(80, 2, "CTRL+P")
                AddNewTapeOther(81, 2, "CTRL+Q")
                AddNewTapeOther(82, 2, "CTRL+R")
                AddNewTapeOther(83, 2, "CTRL+S")
                AddNewTapeOther(84, 2, "CTRL+T")
                AddNewTapeOther(85, 2, "CTRL+U")
                AddNewTapeOther(86, 2, "CTRL+V")
                AddNewTapeOther(87, 2, "CTRL+W")
                AddNewTapeOther(88, 2, "CTRL+X")
                AddNewTapeOther(89, 2, "CTRL+Y")
                AddNewTapeOther(90, 2, "CTRL+Z")

            End If
        End If

        If C Then
            ' The user name and password come from GB, and the DSN comes from GD.
            ConnectGD = "DSN=" & UpgradeSupport.GDataGDGlobal_definst.GD.DSN & _
                ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & _
                ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
            If GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj Then
                Help.FileName = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.GHelpPath, "GUIAdj.chm")
            Else
                Help.FileName = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.GHelpPath, "GUISale.chm")
            End If
        End If

        If C Then
            ' The auto-print object is created only after every earlier step has succeeded.
            GGlobal.SMAutoPrint = New GSMAutoPrint
        End If

        ' When requested, the splash closes whether or not start-up succeeded.
        If closeSplash Then
            UpgradeSupport.GUIGUIGlobal_definst.GU.UnloadSplash()
        End If
        ' After an otherwise successful start-up, an active French fiscal rule closes the splash
        ' even when closeSplash is False. It then shows the refusal message and returns False.
        If C And UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.FrenchFiscalRule Then
            UpgradeSupport.GUIGUIGlobal_definst.GU.UnloadSplash()
            GUI.GMessageBox.Exclamation((GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.NotAvailableWhenFrenchFiscalRule)), (UpgradeSupport.GGPLApplication_definst.GetApplicationTitle(GPLApplication.ApplicationEnum.GUISale)))
            Return False
        Else
            Return C
        End If

    End Function
    ''' <summary>
    ''' Builds one tape entry from the key code, shift value and label, and saves it; the save
    ''' result is ignored.
    ''' </summary>
    Private Sub AddNewTapeOther(ByRef KeyCode As Short, ByRef Shift As Short, ByRef Letter As String)
        Dim TapeOther As GTapeOther

        TapeOther = New GTapeOther
        TapeOther.KeyCode = KeyCode
        TapeOther.Shift = Shift
        TapeOther.Letter.Value = Letter

        TapeOther.AddNew(True)

    End Sub

    ''' <summary>
    ''' Printing follows SConfig only in sale mode; every other mode reports False.
    ''' </summary>
    Public Function PrintEnabled() As Boolean
        If GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale Then
            PrintEnabled = GGlobal.SConfig.PrintEnabled
        Else
            PrintEnabled = False
        End If
    End Function

    ''' <summary>
    ''' Creates the shared global objects that Init and the rest of the application use. It runs
    ''' from the constructor, so they exist before Init is called.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        GGlobal.Config = New GBasic.GConfig
        GGlobal.MMessage = New GBasic.GMMessage
        GGlobal.MDB = New GBasic.GMDBDAO

        GGlobal.SConfig = New GSConfig
        GGlobal.SMFreeTime = New GSMFreeTime
        GGlobal.SMRental = New GSMRental
        GGlobal.SMClient = New GSMClient
        GGlobal.SMStock = New GSMStock
        GGlobal.SMMagCard = New GSMMagCard
        GGlobal.SMTemposki = New GSMTemposki
        GGlobal.SMPhoto = New GSMPhoto
        GGlobal.SMPT = New GSMPT
        GGlobal.SMDisplay = New GSMDisplay
        GGlobal.SMOrder = New GSMOrder
        GGlobal.SMReportControl = New GSMReportControl
        GGlobal.SMSDControl = New GSMSDControl
    End Sub
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub


    ''' <summary>
    ''' Returns False and shows the same warning when the current time is before GD's StartDate or
    ''' after its EndDate. Otherwise it returns True. The comparisons use GBDate's IsInfTo and
    ''' IsSupTo.
    ''' </summary>
    Private Function OKDate() As Boolean
        Dim Now As New GBasic.GBDate
        Dim MB As New GUI.GMessageBox

        OKDate = True

        ' The local variable is named Now, so the clock is read through DateAndTime.Now.
        Now.Value = DateAndTime.Now

        If Now.IsInfTo((UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.StartDate)) Then
            MB.Exclamation((GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ECurrentDateNotOK)), (GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ECurrentDateNotOKTitle)))
            OKDate = False
        ElseIf Now.IsSupTo((UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.EndDate)) Then
            MB.Exclamation((GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ECurrentDateNotOK)), (GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ECurrentDateNotOKTitle)))
            OKDate = False
        End If

    End Function

End Class
