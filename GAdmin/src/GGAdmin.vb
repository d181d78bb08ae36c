' Provides the administration entry object. Init brings up the dependent libraries in order, reads
' GAdmin.ini to find the message file, opens the GAdmin Access database through a DSN and loads
' the administrator config, then records success in the module flag InitOK. Most database members
' pass straight through to the module-level MDB connection. ChangeTarget and ChangeGSharedTarget
' relocate data folders by closing connections, moving paths and DSNs through MFileSeason, and
' then reconnecting, including on their failure paths. The constructor fills the module globals in
' GGlobal, including GADMI, so a GGAdmin must be constructed before any code that uses them.
Imports GAdmin.GDeclaration
Imports GBasic.GBasic
Imports GBasic.GDeclaration
Imports GBasicCS
Imports GData.GData
Imports GGCLient.GGCLient
Imports GSale.GSale
Imports GSDControl
Imports GUIGeski.GUIGeski

Public Class GGAdmin
  Private Const TRANSMITTED As Int16 = 4 'valeur du STransmissionState.Status

  'les classes de l'objet
  Public Cashier As GData.GCashier
  Public CashDesk As GData.GCashDesk
  Public [Error] As GBasic.GError


  Public ADMConfig As GADMConfig
  Public ControlSale As GControlSale

  ''' <summary>
  ''' Decides in DisconnectAll and ConnectAll whether the GI and GA connections are also closed and
  ''' reopened; GT is handled in both cases.
  ''' </summary>
  Public IsCentral As Boolean
  ''' <summary>
  ''' Relative path of the message file, read from the Database/Message key of GAdmin.ini and
  ''' appended to G7Path.
  ''' </summary>
  Private PathFile As String

  ''' <summary>
  ''' When InitOK is already set, returns True without repeating any step. Otherwise each step runs
  ''' only while the ones before it succeeded, so the first failure skips all later steps.
  ''' </summary>
  Public Function Init() As Boolean
    Dim ok As Boolean = True

    If Not InitOK Then
      ok = GBasicGBGlobal_definst.GB.Init(True)
      If ok Then ok = GUIGUIGlobal_definst.GU.Init()
      If ok Then ok = GDataGDGlobal_definst.GD.Init()
      If ok Then ok = GUIGeskiGUIGlobal_definst.GUG.Init()
      If ok Then ok = GSaleGSLGlobal_definst.GSL.Init()
      ' Taken from GB even when a library init failed, so Error is available for reporting either
      ' way.
      [Error] = GBasicGBGlobal_definst.GB.Error
      If ok Then config.Init(GBasicGBGlobal_definst.GB.GLocalPath & "\Admin\GAdmin.ini")
      If ok Then
        ' Uses an empty default. When the key cannot be read, ok becomes False and the failure is
        ' reported as a missing GAdmin.ini.
        ok = config.ReadString("Database", "Message", "", PathFile, False)
        If ok Then
          ok = MMessage.Init(GBasicGBGlobal_definst.GB.G7Path & "\" & PathFile)
          If Not ok Then
            GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMInitMessageFailed) & " GAdmin", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
          End If
        Else
          GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMFileNotFound) & " GAdmin.ini", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End If
      End If
      If ok Then
        ' Any ConnectDB failure, including a failed DSN save, is reported here as a missing
        ' GAdmin.mdb.
        ok = ConnectDB()
        If Not ok Then
          GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMFileNotFound) & " GAdmin.mdb", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End If
      End If
      ' FindConfig succeeds only when the Config table holds exactly one row.
      If ok Then ok = MADMConfig.FindConfig(ADMConfig)
      ' InitOK is set only when every step succeeded, so a later call runs the steps again after a failure.
      InitOK = ok
    End If

    Init = ok
  End Function

  ''' <summary>
  ''' Copies the active season's start and end dates into the GD config and writes them with
  ''' Update(True). Does nothing when no active season is found.
  ''' </summary>
  Public Sub UpdateActiveSeasonPeriod()
    Dim activeSeason As GSeason = New GSeason()
    If activeSeason.FindActive Then
      With GDataGDGlobal_definst.GD.GDConfig
        'With UpdateActiveSeasonPeriod, revalidate date StartDate and StartDate of active season at each change target
        .StartDate.Value = activeSeason.StartDate.Value
        .EndDate.Value = activeSeason.EndDate.Value
        .Update(True)
        LogFile.Log(GBasicCS.TraceLevel.TLVerbose, String.Format("Update active season period to [{0}]-[{1}]", .StartDate.DateFormatString, .EndDate.DateFormatString))
      End With
    End If
  End Sub
  Public Function InitGA(ByRef Company As GBasic.GBString) As Boolean
    InitGA = GAccountGAGlobal_definst.GA.Init(Company)
  End Function

  Public Function InitGI(ByRef Company As GBasic.GBString) As Boolean
    InitGI = GInvoicingGIGlobal_definst.GI.Init(Company)
  End Function

  Public Function InitGT() As Boolean
    InitGT = GTransmissionGTGlobal_definst.GT.Init
  End Function

  ''' <summary>
  ''' Thin wrappers over the module MDB. EndTransaction receives the outcome flag, just as
  ''' GMADMConfig.Update passes whether its query succeeded.
  ''' </summary>
  Public Function BeginTransaction() As Boolean
    BeginTransaction = MDB.BeginTransaction
  End Function
  Public Function EndTransaction(ByRef result As Boolean) As Boolean
    EndTransaction = MDB.EndTransaction(result)
  End Function
  Public Function ExecuteQueryWithResult(ByRef Query As String, ByRef result As GBasic.GMDBResultSet, ByRef nbr As Int32) As Boolean
    ExecuteQueryWithResult = MDB.ExecuteQueryWithResult(Query, result, nbr)
  End Function
  Public Function ExecuteQuery(ByRef Query As String) As Boolean
    ExecuteQuery = MDB.ExecuteQuery(Query)
  End Function

  ''' <summary>
  ''' The database is read from GCurrentPath\Admin\GAdmin.mdb; for example, D:\Data gives
  ''' D:\Data\Admin\GAdmin.mdb. An Access DSN named GAdmin is saved for it, and a new GMDB is opened
  ''' by that DSN name.
  ''' </summary>
  Public Function ConnectDB() As Boolean
    Dim filename As String = System.IO.Path.Combine(GBasicGBGlobal_definst.GB.GCurrentPath, "Admin", "GAdmin.mdb")
    If Not System.IO.File.Exists(filename) Then
      GBasicGBGlobal_definst.GB.Error.InitWithString("File GAdmin not found", GBasic.GDeclaration.EErrorLevel.ELError, "GGAdmin", "ConnectDB", filename, "", 0, "")
      Return False
    End If

    Dim dsn As GBasic.GDsn = GBasic.GDsn.MakeDsnAccess("GAdmin", filename)
    If Not dsn.Save(False) Then Return False

    MDB = New GBasic.GMDB
    ConnectDB = MDB.Init("GAdmin")
  End Function

  ''' <summary>
  ''' Clearing MDB means a second call does nothing.
  ''' </summary>
  Public Sub DisconnectDB()
    If Not MDB Is Nothing Then
      MDB.Dispose()
      MDB = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Creates every module global. Because GADMI is set to Me, the most recently constructed GGAdmin
  ''' becomes the shared instance. The MDB created here is replaced by the next ConnectDB.
  ''' </summary>
  Private Sub Class_Initialize_Renamed()
    config = New GBasic.GConfig
    MMessage = New GBasic.GMMessage
    MDB = New GBasic.GMDB
    MSeason = New GMSeason
    MFileSeason = New GMFileSeason
    GADMI = Me
    ADMConfig = New GADMConfig
    MADMConfig = New GMADMConfig
    ControlSale = New GControlSale
    MCCashState = New GMCCashState
    MLockDatabase = New GMLockDatabase
    Cashier = New GData.GCashier
  End Sub
  Public Sub New()
    MyBase.New()
    Class_Initialize_Renamed()
  End Sub

  ''' <summary>
  ''' Closes the library connections, then forces a collection and waits for finalizers, so released
  ''' objects are finalized before the caller continues. ChangeTarget relies on this order when it
  ''' moves database files next.
  ''' </summary>
  Public Sub DisconnectAll()
    GWGClientGWGCGlobal_definst.GWGC.DisconnectAll()
    GUIGeskiGUIGlobal_definst.GUG.DisconnectDB()
    GDataGDGlobal_definst.GD.DisconnectDB()
    GSaleGSLGlobal_definst.GSL.DisconnectDB()
    If Not GSDControl.GAccessControl.CurrentAccessControl Is Nothing Then
      GSDControl.GAccessControl.CurrentAccessControl.DisconnectDB()
    End If
    If IsCentral Then
      GInvoicingGIGlobal_definst.GI.DisconnectDB()
      GAccountGAGlobal_definst.GA.DisconnectDB()
      GTransmissionGTGlobal_definst.GT.DisconnectDB()
    Else
      GTransmissionGTGlobal_definst.GT.DisconnectDB()
    End If

    GC.Collect()
    GC.WaitForPendingFinalizers()
  End Sub

  ''' <summary>
  ''' Mirrors DisconnectAll, but it does not touch GWGC and does not force a collection.
  ''' </summary>
  Public Sub ConnectAll()
    GUIGeskiGUIGlobal_definst.GUG.ConnectDB()
    GDataGDGlobal_definst.GD.ConnectDB()
    GSaleGSLGlobal_definst.GSL.ConnectDB()
    If Not GSDControl.GAccessControl.CurrentAccessControl Is Nothing Then
      GSDControl.GAccessControl.CurrentAccessControl.ConnectDB()
    End If
    If IsCentral Then
      GInvoicingGIGlobal_definst.GI.ConnectDB()
      GAccountGAGlobal_definst.GA.ConnectDB()
      GTransmissionGTGlobal_definst.GT.ConnectDB()
    Else
      GTransmissionGTGlobal_definst.GT.ConnectDB()
    End If
  End Sub


  ' Function to changer of target, to set a new group of sharing data (for different users)
  Public Function ChangeTarget(ByVal dest As String, ByVal moveData As Boolean) As Boolean
    Dim activeSeason As GSeason = New GSeason

    If Not activeSeason.FindCurrent Then
      GADMI.Error.InitWithString("La saison courante n'existe pas", GBasic.GDeclaration.EErrorLevel.ELError, "GGAdmin", "ChangeTarget", "", "", 0, "")
      Return False
    End If
    LogFile.LogSection("Change target: Start")
    ' Disconnect all database
    DisconnectAll()
    DisconnectDB()
    ' Copy GSHARED + Season + GALWAYS in destination file
    If moveData AndAlso Not MFileSeason.MoveSeason(activeSeason, dest, GDeclaration.MoveSeasonMode.ChangeTarget) Then
      ConnectDB()
      ConnectAll()
      Return False
    End If
    ' Copy all ini and tables
    If Not GBasicGBGlobal_definst.GB.DirIsAccessible(dest & "\DB", True) _
      OrElse Not GBasicGBGlobal_definst.GB.DirIsAccessible(dest & "\INI", True) _
      OrElse Not MFileSeason.ChangeDSN(GBasicGBGlobal_definst.GB.ActiveSeasonCode, dest) _
      OrElse Not MFileSeason.ChangeGPath(dest) _
      OrElse Not MFileSeason.ChangeGCurrentPath(dest) Then
      ConnectDB()
      ConnectAll()
      Return False
    End If
    ' Connect all database
    ConnectDB()
    ConnectAll()
    LogFile.LogSection("Change target: End")
    Return True
  End Function

  ' Function to changer of target, to set a new group of sharing data (for different users)
  Public Function ChangeGSharedTarget(ByRef dest As String) As Boolean
    Dim MDF As GBasic.GBString = New GBasic.GBString
    Dim compCount As Short
    Dim comp() As String = Nothing
    Dim useComp() As String = Nothing
    Dim ok As Boolean
    Dim DSNShared As GBasic.GDsn = New GBasic.GDsn

    LogFile.LogSection("Change shared target: Start")
    ok = config.ReadSection("SharedDB", compCount, comp, useComp)
    ' check all file existence
    For i As Short = 0 To compCount - 1 Step 1
      ' Once ok is False, the remaining files are not checked; with three entries and the second
      ' missing, the third is never tested.
      If ok Then ok = GBasicGBGlobal_definst.GB.FileIsAccessible(dest & "\DB\" & useComp(i), True)
    Next i
    ' Dsn GSHARED already set in Connection
    ' Disconnect GSHARED
    ' Locate files without GSHARED part
    ' Dsn GSHARED changed with new path
    ' Connect GSHARED
    If ok Then
      GSaleGSLGlobal_definst.GSL.DisconnectDB()
      ok = MFileSeason.ChangeGSharedPath(dest)
      If ok Then MFileSeason.ChangeDSN_SharedDB(dest)
      GSaleGSLGlobal_definst.GSL.ConnectDB()
    End If
    LogFile.LogSection("Change shared target: End")
    Return ok
  End Function
  Public Function UnLockAccount() As Boolean
    UnLockAccount = MLockDatabase.UnLockAccount
  End Function

  Public Function UnLockCashState(ByRef companyCode As GBasic.GBString, ByRef d As GBasic.GBDate) As Boolean
    UnLockCashState = MLockDatabase.UnLockCashState(companyCode, d)
  End Function

  ''' <summary>
  ''' Succeeds only when all five General keys can be read; otherwise it returns False and leaves
  ''' the file unwritten. The User value is passed as the second company-code argument and CashDesk
  ''' as the database descriptor. CShort throws when PositionNumber is not numeric.
  ''' </summary>
  Public Function CheckSCashState(ByRef p_companyCode As GBasic.GBString, ByRef p_theCashStateFile As GBasic.GConfig) As Boolean
    Dim mydate As GBasic.GBDate = New GBasic.GBDate
    Dim companyCode As GBasic.GBString = New GBasic.GBString
    Dim userID As String = ""
    Dim databaseDescriptor As GBasic.GBString = New GBasic.GBString
    Dim cashdesk As String = ""
    Dim cashDeskModel As GBasic.GBString = New GBasic.GBString
    Dim CashDeskModelCode As String = ""
    Dim activePos As String = ""
    Dim turnOver As Double
    Dim turnOverDeclared As Double
    Dim senderID As String = ""
    Dim status As String = ""
    Dim result As Boolean = True

    result = p_theCashStateFile.ReadDate("General", "AccountingDate", mydate.Value)
    result = result And p_theCashStateFile.ReadString("General", "User", "", userID, False)
    result = result And p_theCashStateFile.ReadString("General", "CashDesk", "", cashdesk, False)
    result = result And p_theCashStateFile.ReadString("General", "CashDeskModel", "", CashDeskModelCode, False)
    result = result And p_theCashStateFile.ReadString("General", "PositionNumber", "", activePos, False)
    'Si pas de contrôle de caisse avec date de compta, userID, cashdesk, cashDeskModel, ActivePos
    If result Then
      companyCode.Value = Trim(userID)
      databaseDescriptor.Value = Trim(cashdesk)
      cashDeskModel.Value = Trim(CashDeskModelCode)
      result = GSaleGSLGlobal_definst.GSL.GetSCashState(p_companyCode, mydate, companyCode, cashDeskModel, databaseDescriptor, CShort(activePos))
      If result Then
        ' On a successful lookup, the creation date, the numeric status as text and the computed
        ' turnover are written back into the General section.
        result = p_theCashStateFile.WriteDate("General", "CreationDate", GSaleGSLGlobal_definst.GSL.SCashState.CreationDate.Value)
        result = result And p_theCashStateFile.WriteString("General", "Status", CStr(GSaleGSLGlobal_definst.GSL.SCashState.Status))
        GSaleGSLGlobal_definst.GSL.CalculateTurnOver(GDataGDGlobal_definst.GD.MainCurrency, GDataGDGlobal_definst.GD.SecondCurrency, turnOver, turnOverDeclared, False)
        result = result And p_theCashStateFile.WriteDouble("General", "Turnover", turnOver)
      Else
        ' Si pas récup SCashState
        result = True
        ' When no SCashState is returned, this branch succeeds only if Trans/Sender and
        ' General/Status can both be read, and it then writes the sender back as Trans/Receiver.
        result = p_theCashStateFile.ReadString("Trans", "Sender", "", senderID, False)
        result = result And p_theCashStateFile.ReadString("General", "Status", "", status, False)
        If result Then
          result = p_theCashStateFile.WriteString("Trans", "Receiver", senderID)
        End If
      End If
    End If
    CheckSCashState = result
  End Function


  ''' <summary>
  ''' Opens the analyser for the given company as a modal dialog; the dialogs below follow the same
  ''' pattern.
  ''' </summary>
  Public Sub ShowCSAnalyserList(ByRef companyCode As GBasic.GBString)
    Dim DBMS As frmCSAnalyserList

    DBMS = New frmCSAnalyserList
    DBMS.CompanyCode = companyCode
    DBMS.ShowDialog()
  End Sub

  Public Sub ShowAccountAnalyser(ByRef companyCode As GBasic.GBString)
    Dim DBMS As frmAccountAnalyser

    DBMS = New frmAccountAnalyser
    DBMS.CompanyCode = companyCode
    DBMS.ShowDialog()
  End Sub

  ''' <summary>
  ''' All arguments are handed to frmDBConfig.ShowMe, which decides how the dialog behaves.
  ''' </summary>
  Public Sub ShowDBConfig(ByVal id As GData.GDeclaration.EDatabaseDescriptor, ByVal CompanyCode As GBasic.GBString, ByVal Component As GBasic.IDatabaseConfigurator, ByVal CreateMode As GDeclaration.EDBCreateMode, ByVal AllowChangeAccessLocation As Boolean, ByVal DBTitle As String, ByRef BackupLocation As GBasic.GBString)
    Dim DBMS As frmDBConfig

    DBMS = New frmDBConfig
    DBMS.ShowMe(id, CompanyCode, Component, CreateMode, AllowChangeAccessLocation, DBTitle, BackupLocation)
  End Sub

  Public Sub ShowDBCreate()
    Dim Cancel As GBasic.GBBoolean = New GBasic.GBBoolean
    Dim CreateMode As GDeclaration.EDBCreateMode
    Dim path As GBasic.GBString = New GBasic.GBString
    Dim Company As GBasic.GBString = New GBasic.GBString
    Dim DBMS As frmDBCreate

    DBMS = New frmDBCreate
    ' Processes pending window messages before the dialog opens. The company, path, create mode
    ' and cancel values filled by ShowMe are discarded on return.
    Application.DoEvents()
    DBMS.ShowMe(Cashier.CompanyCode, True, "", Company, "", path, CreateMode, GBasic.GDeclaration.EDBJob.EDBJCreate, Cancel)
  End Sub

  Public Sub ShowDBTransfert()
    Dim DBMS As frmDBTransfert

    DBMS = New frmDBTransfert
    Application.DoEvents()
    DBMS.ShowMe(True, "", "", "", "")
  End Sub

  Public Sub ShowToolsEncryption()
    Dim DBMS As frmEncryption

    DBMS = New frmEncryption()
    DBMS.ShowDialog()
  End Sub

  Public Sub Trace()
  End Sub
End Class
