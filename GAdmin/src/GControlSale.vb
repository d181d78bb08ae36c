' Maintains a per-season local Access database of cash-state control records (table CCashState)
' and computes a control state for each record. The records come from the sale control table, from
' the shared database, and from zipped exports sent by other cash desks. ConnectGControlSale must
' run first: it opens MDBCS and sets strPathControlSale, which every query and SendControlSale
' rely on. Each load path builds GCCashState objects through InitCCashState or
' ConvertFromSCashState, then refreshes status, accounting data and ControlState before the rows
' are added or updated. SendControlSale zips the local database with the season file;
' ReceiveControlSale unzips such archives, checks season and application ID, and merges rows
' through InsertFileInControlSale.
Imports GBasic
Imports GAccount
Imports GSale
Imports GDevice
Imports GGGUISale
Imports GUI
Imports DAO

Public Class GControlSale

    ''' <summary>
    ''' Connection to the local control database; created in the constructor but only usable after
    ''' ConnectGControlSale has called Init on it.
    ''' </summary>
    Public MDBCS As GMDBDAO
    ''' <summary>
    ''' Full path of the local control database file, set by ConnectGControlSale and zipped by
    ''' SendControlSale; empty until a connection succeeds.
    ''' </summary>
    Public strPathControlSale As String

    ''' <summary>
    ''' Application ID written into archives by SendControlSale and required by ReceiveControlSale,
    ''' so only archives produced by this class are imported.
    ''' </summary>
    Private Const ID_CONTROL_SALE As String = "CONTROL_SALE"

    ''' <summary>
    ''' Error codes passed to the error object in ReceiveControlSale.
    ''' </summary>
    Private Enum Error_Renamed As Integer
        EBadZipFile
        EDiskEmpty
        EMakeTempDir
        ESeasonNotValid
    End Enum

    Public Sub New()
        MDBCS = New GMDBDAO
    End Sub

    ''' <summary>
    ''' Returns False without touching the disk if the database name is missing from the
    ''' configuration. Otherwise it ensures LocalPath\LocalDB\&lt;active season&gt; exists and, on
    ''' first use of a season, copies the empty model database there before opening it. Each season
    ''' therefore gets its own file.
    ''' </summary>
    Public Function ConnectGControlSale() As Boolean
        Dim bRet As Boolean
        Dim strBBase As String = ""

        Dim strPath As String

        bRet = GGlobal.config.ReadString("Database", "GControlSale", "", strBBase)
        If bRet Then
            strPath = GBasicGBGlobal_definst.GB.GLocalPath & "\LocalDB\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode
            ' MkDir creates only the last level, so LocalPath\LocalDB must already exist.
            If Dir(strPath, FileAttribute.Directory) = "" Then
                MkDir(strPath)
            End If
            strPathControlSale = strPath & "\" & strBBase

            ' An existing file is kept, so data from earlier sessions in the same season survives
            ' reconnects.
            If Dir(strPathControlSale, FileAttribute.Normal) = "" Then
                FileCopy(GBasicGBGlobal_definst.GB.G7Path & "\ModelLocalDB\" & strBBase, strPathControlSale)
            End If

            bRet = MDBCS.Init(strPathControlSale)
        End If
        ConnectGControlSale = bRet

    End Function

    Public Sub DisconnectGControlSale()
        MDBCS.Dispose()
    End Sub

    Public Function ExecuteQueryWithResult(ByRef req As String, ByRef rs As Recordset, _
                                           ByRef nbr As Integer) As Boolean
        ExecuteQueryWithResult = MDBCS.ExecuteQueryWithResult(req, rs, nbr)
    End Function

    ''' <summary>
    ''' Used on non-central desks: if the transmission module knows the cash state, the Transmitted
    ''' flag is OR-ed in and its position number and accounting date are taken over; otherwise the
    ''' record is left unchanged.
    ''' </summary>
    Private Sub CheckTransmitted(ByVal CCashState As GCCashState)
        Dim AccountState As New GTransmission.GAccountState

        If (GTransmissionGTGlobal_definst.GT.FindAccountState(CCashState.CompanyCode, CCashState.InternalRef, AccountState)) Then
            CCashState.Status = CCashState.Status Or GSale.GDeclaration.ECashStateStatus.ECSSTransmitted
            CCashState.PositionNumber = AccountState.PositionNumber
            CCashState.AccountingDate = AccountState.AccountingDate.Value
        End If
    End Sub

    ''' <summary>
    ''' Used on central desks for stopped states. If accounting knows the cash state, its status
    ''' replaces the record's whole status, along with position and date.
    ''' </summary>
    Private Sub CheckAccounted(ByVal ccs As GCCashState)
        Dim accountState As New GAccount.GCashState

        If (GAccountGAGlobal_definst.GA.FindCashState(ccs.CompanyCode, ccs.InternalRef, accountState)) Then
            ccs.Status = accountState.Status
            ccs.PositionNumber = accountState.PositionNumber
            ccs.AccountingDate = accountState.AccountingDate.Value
        Else
            ccs.Status = ccs.Status And (GSale.GDeclaration.ECashStateStatus.ECSSReceived Or _
                GSale.GDeclaration.ECashStateStatus.ECSSStopped Or GSale.GDeclaration.ECashStateStatus.ECSSTransmitted Or _
                GSale.GDeclaration.ECashStateStatus.ECSSReaffected)
        End If

    End Sub

    ''' <summary>
    ''' Fills a cash state from the current recordset row. The three control columns are read only
    ''' when bControlSale is True, which callers pass for CCashState rows and not for
    ''' SCashStateControl rows.
    ''' </summary>
    Private Sub InitCCashState(ByRef CCashState As GCCashState, ByVal rs As Recordset, _
                                ByVal bControlSale As Boolean)
        With CCashState
            .CompanyCode.SQLToVB(rs.Fields("CompanyCode").Value)
            .InternalRef.SQLToVB(rs.Fields("InternalRef").Value)
            .UserCode.SQLToVB(rs.Fields("UserCode").Value)
            .CashDeskCode.SQLToVB(rs.Fields("CashDeskCode").Value)
            .CashDeskModelCode.SQLToVB(rs.Fields("CashDeskModelCode").Value)
            .CreationDate = rs.Fields("CreationDate").Value
            .PositionNumber = rs.Fields("PositionNumber").Value
            .AccountingDate = rs.Fields("AccountingDate").Value
            .NumFirstTicket = rs.Fields("NumFirstTicket").Value
            .NumLastTicket = rs.Fields("NumLastTicket").Value
            .Status = rs.Fields("Status").Value
            .TurnOver = rs.Fields("TurnOver").Value
            If (bControlSale) Then
                .Comment = GBString.ConvertFromSQL(rs.Fields("Comment").Value)
                .ControlState = rs.Fields("ControlState").Value
                .IsAjusted = rs.Fields("IsAjusted").Value
            End If
        End With
    End Sub

    ''' <summary>
    ''' Builds a new local record from a shared-database cash state. Turnover is recalculated from
    ''' the shared database rather than copied. Comment, ControlState and IsAjusted keep their
    ''' defaults until the caller runs UpdateCCashState.
    ''' </summary>
    Private Function ConvertFromSCashState(ByVal scs As GSCashState)
        Dim ccs As New GCCashState
        ccs.CompanyCode.Value = scs.CompanyCode.Value
        ccs.InternalRef.Value = scs.InternalRef.Value
        ccs.UserCode.Value = scs.UserCode.Value
        ccs.CashDeskCode.Value = scs.CashDeskCode.Value
        ccs.CashDeskModelCode.Value = scs.CashDeskModelCode.Value
        ccs.CreationDate = scs.CreationDate.Value
        ccs.PositionNumber = scs.PositionNumber
        ccs.AccountingDate = scs.AccountingDate.Value
        ccs.NumFirstTicket = scs.NumFirstTicket
        ccs.NumLastTicket = scs.NumLastTicket
        ccs.Status = scs.Status
        ccs.TurnOver = GSaleGSLGlobal_definst.GSL.CalculateTurnOverInSharedDb(scs.CompanyCode.Value, scs.InternalRef.Value)
        Return ccs
    End Function

    Private Sub UpdateControlState(ByVal ccs As GCCashState)
        ccs.ControlState = ComputeControlState(ccs)
    End Sub

    ''' <summary>
    ''' Tests are ordered: Adjusted wins, then a state that is not Stopped, then transmission, then
    ''' accounting. On a central desk a stopped state is NotTransmitted only when the desk transmits
    ''' here and its file is missing. On other desks it is NotTransmitted when the Transmitted flag
    ''' is absent.
    ''' </summary>
    Private Function ComputeControlState(ByVal ccs As GCCashState) As GDeclaration.EControlCashStateStatus
        Dim status = ccs.Status
        If (status.HasFlag(GSale.GDeclaration.ECashStateStatus.ECSSAdjusted)) Then
            Return GDeclaration.EControlCashStateStatus.ECCSSOK
        End If
        If (Not status.HasFlag(GSale.GDeclaration.ECashStateStatus.ECSSStopped)) Then
            Return GDeclaration.EControlCashStateStatus.ECCSSNotStopped
        End If
        If GGlobal.GADMI.CashDesk.IsCentral() Then
            If IsCashDeskTranmittedHere(ccs.CompanyCode, ccs.CashDeskCode) AndAlso Not IO.File.Exists(ccs.GetFileName()) Then
                Return GDeclaration.EControlCashStateStatus.ECCSSNotTransmitted
            End If
        Else
            If Not status.HasFlag(GSale.GDeclaration.ECashStateStatus.ECSSTransmitted) Then
                Return GDeclaration.EControlCashStateStatus.ECCSSNotTransmitted
            End If
        End If
        ' Adjusted already returned OK above, so on a central desk every state reaching this line
        ' returns NotAcounted.
        If GGlobal.GADMI.CashDesk.IsCentral And Not status.HasFlag(GSale.GDeclaration.ECashStateStatus.ECSSAdjusted) Then
            Return GDeclaration.EControlCashStateStatus.ECCSSNotAcounted
        End If
        Return GDeclaration.EControlCashStateStatus.ECCSSOK
    End Function

    ''' <summary>
    ''' Rebuilds local rows from SCashStateControl for one company and cash desk. With bReset every
    ''' CCashState row is deleted first; otherwise only that desk's rows are deleted, and the other
    ''' desks' rows are then refreshed through UpdateReceivedCashStates.
    ''' </summary>
    Public Function InitControlSale(ByVal CompanyCode As GBString, _
                   ByVal CashDeskCode As GBString, ByVal bReset As Boolean) As Boolean
        Dim Req As String
        Dim rs As Recordset

        Req = "DELETE FROM CCashState"
        If (Not bReset) Then
            Req = Req & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal() & _
                " AND CashDeskCode" & CashDeskCode.VBtoSQLEgal()
        End If
        If (Not MDBCS.ExecuteQuery(Req)) Then
            Return False
        End If

        ' The source rows come from the sale module's database, not from MDBCS.
        rs = Nothing
        Dim lCount As Integer
        Req = "SELECT * from SCashStateControl " & _
            "WHERE CompanyCode" & CompanyCode.VBtoSQLEgal() & _
            " AND CashDeskCode" & CashDeskCode.VBtoSQLEgal() & _
            " ORDER BY InternalRef"
        If (Not MyGGUISale.ExecuteQueryWithResult(Req, rs, lCount)) Then
            Return False
        End If
        Dim bCentral As Boolean = GGlobal.GADMI.CashDesk.IsCentral()
        Dim CCashState As GCCashState
        ' Rows are inserted one by one without a transaction. If AddNew fails, rows already
        ' inserted stay, and the earlier DELETE is not undone.
        While (Not rs.EOF)
            CCashState = New GCCashState
            InitCCashState(CCashState, rs, False)
            ' On a non-central desk only stopped states not yet flagged as transmitted are checked
            ' against transmission; on a central desk stopped states are checked against
            ' accounting instead.
            If (Not bCentral And CCashState.Status.HasFlag(GSale.GDeclaration.ECashStateStatus.ECSSStopped) And _
                Not CCashState.Status.HasFlag(GSale.GDeclaration.ECashStateStatus.ECSSTransmitted)) Then
                CheckTransmitted(CCashState)
            End If
            If bCentral AndAlso CCashState.Status.HasFlag(GSale.GDeclaration.ECashStateStatus.ECSSStopped) Then
                CheckAccounted(CCashState)
            End If
            UpdateControlState(CCashState)
            ' IsAjusted reflects the Reaffected flag, not the Adjusted flag used by
            ' ComputeControlState.
            CCashState.IsAjusted = CCashState.Status.HasFlag(GSale.GDeclaration.ECashStateStatus.ECSSReaffected)
            If (Not CCashState.AddNew) Then
                rs.Close()
                Return False
            End If
            rs.MoveNext()
        End While
        rs.Close()

        If (Not bReset) Then
            If (Not UpdateReceivedCashStates(CompanyCode, CashDeskCode)) Then
                Return False
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Merges shared-database cash states into the local rows of the company whose CashDeskCode
    ''' matches through VBtoSQLDiff. Known InternalRefs are updated; unknown ones are inserted. Each
    ''' row is written individually with no enclosing transaction.
    ''' </summary>
    Public Function UpdateWithSharedDb(ByVal CompanyCode As GBString, ByVal CashDeskCode As GBString) As Boolean

        Dim dictionary = New Dictionary(Of String, GCCashState)()

        Dim rs As Recordset
        Dim Req As String
        Dim lCount As Integer
        Dim CCashState As GCCashState

        rs = Nothing
        Req = "SELECT * from CCashState " & _
            "WHERE CompanyCode" & CompanyCode.VBtoSQLEgal() & _
            " AND CashDeskCode" & CashDeskCode.VBtoSQLDiff() & _
            " ORDER BY InternalRef"
        If (Not MDBCS.ExecuteQueryWithResult(Req, rs, lCount)) Then
            Return False
        End If
        While (Not rs.EOF)
            CCashState = New GCCashState
            InitCCashState(CCashState, rs, True)
            ' Dictionary.Add throws on a duplicate key, so the local rows must have distinct
            ' InternalRef values.
            dictionary.Add(CCashState.InternalRef.Value, CCashState)
            rs.MoveNext()
        End While
        rs.Close()

        Dim scashStates = GSaleGSLGlobal_definst.GSL.FindCashStatesInSharedDb(CompanyCode.Value, CashDeskCode.Value)
        For Each scs In scashStates
            Dim existingCCS As GCCashState = Nothing
            If (dictionary.TryGetValue(scs.InternalRef.Value, existingCCS)) Then
                Dim bNeedSave As Boolean = False
                ' Turnover and ticket range are refreshed only while the cash state is not
                ' stopped; once stopped, the local figures are frozen.
                If Not existingCCS.Status.HasFlag(GSale.GDeclaration.ECashStateStatus.ECSSStopped) Then
                    existingCCS.TurnOver = GSaleGSLGlobal_definst.GSL.CalculateTurnOverInSharedDb(scs.CompanyCode.Value, scs.InternalRef.Value)
                    existingCCS.NumFirstTicket = scs.NumFirstTicket
                    existingCCS.NumLastTicket = scs.NumLastTicket
                    bNeedSave = True
                End If

                ' Snapshot of the four fields UpdateCCashState can change, so the row is written
                ' only if they or the ticket data actually changed.
                Dim ccs_ControlState As GDeclaration.EControlCashStateStatus = existingCCS.ControlState
                Dim ccs_Status As GSale.GDeclaration.ECashStateStatus = existingCCS.Status
                Dim ccs_AccountingDate As Date = existingCCS.AccountingDate
                Dim ccs_PositionNumber As Integer = existingCCS.PositionNumber

                ' Status, date and position are first taken from the shared database;
                ' UpdateCCashState may then overwrite them from accounting.
                existingCCS.Status = scs.Status
                existingCCS.AccountingDate = scs.AccountingDate.Value
                existingCCS.PositionNumber = scs.PositionNumber
                UpdateCCashState(existingCCS)

                If bNeedSave OrElse Not (existingCCS.ControlState = ccs_ControlState AndAlso
                                    existingCCS.Status = ccs_Status AndAlso
                                    existingCCS.AccountingDate = ccs_AccountingDate AndAlso
                                    existingCCS.PositionNumber = ccs_PositionNumber) Then
                    If (Not existingCCS.Update()) Then
                        Return False
                    End If
                End If
            Else
                CCashState = ConvertFromSCashState(scs)
                UpdateCCashState(CCashState)
                If (Not CCashState.AddNew()) Then
                    Return False
                End If
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Common refresh for a cash state: accounting lookup for stopped states, then ControlState,
    ''' then IsAjusted from the Reaffected flag. It covers both desk types, unlike the
    ''' branch-specific checks in InitControlSale.
    ''' </summary>
    Private Sub UpdateCCashState(ByVal ccs As GCCashState)
        If ccs.Status.HasFlag(GSale.GDeclaration.ECashStateStatus.ECSSStopped) Then
            CheckAccounted(ccs)
        End If
        UpdateControlState(ccs)
        ccs.IsAjusted = (ccs.Status And GSale.GDeclaration.ECashStateStatus.ECSSReaffected) = GSale.GDeclaration.ECashStateStatus.ECSSReaffected
    End Sub

    ''' <summary>
    ''' Recomputes the control data of local rows whose CashDeskCode matches through VBtoSQLDiff,
    ''' for the given company. Only rows whose control state, status, accounting date or position
    ''' changed are saved, all in one transaction; a failing Update rolls the batch back through
    ''' EndTransaction(False).
    ''' </summary>
    Public Function UpdateReceivedCashStates(ByVal CompanyCode As GBString, ByVal CashDeskCode As GBString) As Boolean
        
        Dim changedCashStates As New System.Collections.Generic.List(Of GCCashState)

        Dim rs As Recordset
        Dim Req As String
        Dim lCount As Integer
        Dim CCashState As GCCashState
        
        rs = Nothing
        Req = "SELECT * from CCashState " & _
            "WHERE CompanyCode" & CompanyCode.VBtoSQLEgal() & _
            " AND CashDeskCode" & CashDeskCode.VBtoSQLDiff() & _
            " ORDER BY InternalRef"
        If (Not MDBCS.ExecuteQueryWithResult(Req, rs, lCount)) Then
            Return False
        End If
        While (Not rs.EOF)
            CCashState = New GCCashState
            InitCCashState(CCashState, rs, True)
            
            Dim ControlState As GDeclaration.EControlCashStateStatus = CCashState.ControlState
            Dim Status As GSale.GDeclaration.ECashStateStatus = CCashState.Status
            Dim AccountingDate As Date = CCashState.AccountingDate
            Dim PositionNumber As Integer = CCashState.PositionNumber
            UpdateCCashState(CCashState)

            If Not (CCashState.ControlState = ControlState AndAlso
                    CCashState.Status = Status AndAlso
                    CCashState.AccountingDate = AccountingDate AndAlso
                    CCashState.PositionNumber = PositionNumber) Then
                changedCashStates.Add(CCashState)
            End If
            rs.MoveNext()
        End While
        rs.Close()

        ' Nothing changed: succeed without opening a transaction.
        If (changedCashStates.Count = 0) Then
            Return True
        End If

        Dim bRes = MDBCS.BeginTransaction()
        If (bRes) Then
            For Each ccs In changedCashStates
                bRes = ccs.Update()
                If (Not bRes) Then
                    Exit For
                End If
            Next
            MDBCS.EndTransaction(bRes)
        End If
        Return bRes

    End Function

    ''' <summary>
    ''' True when this desk's type is the auxiliary cash desk type.
    ''' </summary>
    Public ReadOnly Property IsCentralAux() As Boolean
        Get
            Return GGlobal.GADMI.CashDesk.TypeCodeIs(GData.GDeclaration.ECashDeskType.ECDTAuxiliary)
        End Get
    End Property

    ''' <summary>
    ''' True only when all of these hold: the desk is not this one; this desk is of any central
    ''' type; the other desk exists and is not central; and its master accounting desk equals this
    ''' desk. For an auxiliary central desk, the comparison is against the company's central desk
    ''' instead. Example: non-central desk X has master accounting desk C, and this desk is C, so
    ''' the result is True.
    ''' </summary>
    Public Function IsCashDeskTranmittedHere(companyCode As GBString, code As GBString) As Boolean
        If (code.Value = GGlobal.GADMI.CashDesk.Code.Value) Then
            Return False
        End If
        If (Not GGlobal.GADMI.CashDesk.TypeCodeIs(GData.GDeclaration.ECashDeskType.ECDTAnyCentral)) Then
            Return False
        End If
        Dim cashDesk = GData.GDataProxy.GetCashDesk(companyCode, code)
        If (cashDesk Is Nothing OrElse cashDesk.IsCentral()) Then
            Return False
        End If
        Dim masterAccountingCashDesk = GData.GDataProxy.GetMasterAccountingDataCashDesk(cashDesk)
        If (masterAccountingCashDesk Is Nothing) Then
            Return False
        End If
        Dim masterAccountingCashDeskNew = GGlobal.GADMI.CashDesk
        If (IsCentralAux) Then
            masterAccountingCashDeskNew = GData.GDataProxy.GetCentral(companyCode.Value)
            If (masterAccountingCashDeskNew Is Nothing) Then
                Return False
            End If
        End If
        Return (masterAccountingCashDeskNew.Code.Value = masterAccountingCashDesk.Code.Value)
    End Function

    ''' <summary>
    ''' Writes &lt;drive&gt;&lt;company&gt;-&lt;cash desk&gt;.ZIP containing the local database and
    ''' GSeason.ini, the file name pattern and contents ReceiveControlSale expects. Returns False if
    ''' the drive is not accessible.
    ''' </summary>
    Public Function SendControlSale(ByRef CompanyCode As GBString, ByRef CashDeskCode As GBString) As Boolean
        Dim arrayFiles As New GCollectionString()
        Dim drive As New GDrive
        Dim strZIPFile As String

        SendControlSale = False
        drive.Value = GBasicGBGlobal_definst.GB.Drive
        If (drive.IsAccessible(True, True, False)) Then
            strZIPFile = GBasicGBGlobal_definst.GB.Drive & CompanyCode.Value & "-" & CashDeskCode.Value & ".ZIP"

            arrayFiles.Add(strPathControlSale)
            arrayFiles.Add(GBasicGBGlobal_definst.GB.GPath & "\INI\GSeason.ini")

            SendControlSale = GBasicGBGlobal_definst.GB.ZIPFiles(ID_CONTROL_SALE, arrayFiles, _
                                                   strZIPFile, False, False, True, "", "", GBasic.GDeclaration.EZipFactor.EZF_optimum, False)

        End If
    End Function

    ''' <summary>
    ''' Imports every &lt;company&gt;-*.ZIP archive on the drive, one at a time through the temp
    ''' folder. Each archive must unzip with ID_CONTROL_SALE, carry the active season in GSeason.ini
    ''' and contain an .mdb file. Processing stops at the first failure, but archives already merged
    ''' stay merged, since each merge has its own transaction.
    ''' </summary>
    Public Function ReceiveControlSale(ByRef CompanyCode As GBString) As Boolean
        Dim drive As New GDrive
        Dim strFile As String
        Dim strFileTemp As String
        Dim strIDApplication As String = ""
        Dim lStart As Integer
        Dim lEnd As Integer
        Dim CashDeskZIP As New GBString
        Dim Count As Integer
        Dim arrayFiles() As String

        Dim i As Integer

        Dim bRes As Boolean
        Dim Config As New GConfig
        Dim availableSeasonCode As String = ""

        ReceiveControlSale = False

        If (Not GBasicGBGlobal_definst.GB.MakeDirectory(GBasicGBGlobal_definst.GB.Temp)) Then
            GGlobal.GADMI.Error.Init(GGlobal.MMessage, 2, Error_Renamed.EMakeTempDir, GBasic.GDeclaration.EErrorLevel.easy, "GControlSale", "ReceiveControlSale", GBasicGBGlobal_definst.GB.Temp)
            Exit Function
        End If

        drive.Value = GBasicGBGlobal_definst.GB.Drive
        If (drive.IsAccessible(False, True, False)) Then
            Count = 0

            ' Dir with a pattern starts the enumeration; each later Dir() call without arguments
            ' returns the next match until it returns an empty string.
            strFile = Dir(GBasicGBGlobal_definst.GB.Drive & CompanyCode.Value & "-?*.ZIP", FileAttribute.Normal)
            While (strFile <> "")
                Count = Count + 1
                ' arrayFiles is used from index 1; index 0 stays empty.
                ReDim Preserve arrayFiles(0 To Count)
                arrayFiles(Count) = strFile

                strFile = Dir()
            End While
            If (Count = 0) Then
                GGlobal.GADMI.Error.Init(GGlobal.MMessage, 2, Error_Renamed.EDiskEmpty, GBasic.GDeclaration.EErrorLevel.easy, "GControlSale", "ReceiveControlSale")
                Exit Function
            End If

            With CashDeskZIP
                For i = 1 To Count
                    strFile = arrayFiles(i)
                    ' The cash desk code is the text between the first hyphen and the next dot:
                    ' for C1-D05.ZIP, lStart is 3, lEnd is 7, and Mid(strFile, 4, 3) gives D05. A
                    ' hyphen inside the company code would shift this split.
                    lStart = InStr(strFile, "-")
                    lEnd = InStr(lStart, strFile, ".")
                    .Value = Mid(strFile, lStart + 1, lEnd - (lStart + 1))
                    strFile = GBasicGBGlobal_definst.GB.Drive & strFile

                    ' The temp folder is emptied before each unzip, so the single .mdb found below
                    ' belongs to the current archive.
                    GBasicGBGlobal_definst.GB.DeleteFilesInDirectory(GBasicGBGlobal_definst.GB.Temp, "*.*")
                    bRes = GBasicGBGlobal_definst.GB.UnZIPFiles(strFile, GBasicGBGlobal_definst.GB.Temp, "*.*", strIDApplication)
                    If (bRes) Then
                        Config.Init(GBasicGBGlobal_definst.GB.Temp & "\GSeason.ini")
                        Config.ReadString("Season", "Code", "", availableSeasonCode)
                        bRes = (availableSeasonCode = GBasicGBGlobal_definst.GB.ActiveSeasonCode)
                        If (Not bRes) Then
                            GGlobal.GADMI.Error.Init(GGlobal.MMessage, 2, Error_Renamed.ESeasonNotValid, GBasic.GDeclaration.EErrorLevel.easy, "GControlSale", "ReceiveControlSale", strFile & " : <" & availableSeasonCode & ">")
                        End If
                    End If

                    If (bRes) Then
                        strFileTemp = Dir(GBasicGBGlobal_definst.GB.Temp & "\*.mdb", FileAttribute.Normal)
                        bRes = (strIDApplication = ID_CONTROL_SALE And _
                                strFileTemp <> "")
                        If (bRes) Then
                            bRes = InsertFileInControlSale(GBasicGBGlobal_definst.GB.Temp & "\" & strFileTemp, _
                                CompanyCode, CashDeskZIP)
                        Else
                            GGlobal.GADMI.Error.Init(GGlobal.MMessage, 2, Error_Renamed.EBadZipFile, GBasic.GDeclaration.EErrorLevel.easy, "GControlSale", "ReceiveControlSale", strFile)
                        End If
                    End If
                    If (Not bRes) Then
                        Exit For
                    End If
                Next i
            End With

            ' The temp folder is removed whether the loop succeeded or not.
            GBasicGBGlobal_definst.GB.DeleteAllDirectory(GBasicGBGlobal_definst.GB.Temp)

            ReceiveControlSale = bRes

        End If
    End Function

    ''' <summary>
    ''' Merges the CCashState rows of one company and desk from an imported database into MDBCS. It
    ''' walks both InternalRef-ordered recordsets in one merge pass. A row with a matching
    ''' InternalRef in MDBCS is saved with Update; a row with no match is saved with AddNew. Both
    ''' happen in one transaction.
    ''' </summary>
    Public Function InsertFileInControlSale(ByRef strFileName As String, _
                    ByRef CompanyCode As GBString, _
                     ByRef CashDeskZIP As GBString) As Boolean
        Dim MDBDAOImp As New GMDBDAO
        Dim Req As String
        Dim rs As Recordset = Nothing
        Dim rsImp As Recordset = Nothing
        Dim lCount As Integer
        Dim bRes As Boolean
        Dim toUpdateCashStates As New Collection
        Dim toAddCashStates As New Collection

        If (Not MDBDAOImp.Init(strFileName)) Then
            Return False
        End If

        ' rsImp reads the local MDBCS rows, while rs below reads the imported file.
        Req = "SELECT * from CCashState " & _
            "WHERE CompanyCode" & CompanyCode.VBtoSQLEgal() & _
            " AND CashDeskCode" & CashDeskZIP.VBtoSQLEgal() & _
            " ORDER BY InternalRef"
        If (Not MDBCS.ExecuteQueryWithResult(Req, rsImp, lCount)) Then
            MDBDAOImp.Dispose()
            Return False
        End If

        Req = "SELECT * from CCashState " & _
            "WHERE CompanyCode" & CompanyCode.VBtoSQLEgal() & _
            " AND CashDeskCode" & CashDeskZIP.VBtoSQLEgal() & _
            " ORDER BY InternalRef"
        If (Not MDBDAOImp.ExecuteQueryWithResult(Req, rs, lCount)) Then
            rsImp.Close()
            MDBDAOImp.Dispose()
            Return False
        End If
        Dim irTarget As String
        Dim irLoop As String


        Dim CCashState As GCCashState
        While (Not rs.EOF)
            irTarget = Nothing
            irLoop = GBString.ConvertFromSQL(rs.Fields("InternalRef").Value)
            ' Both recordsets are sorted by InternalRef, so the local cursor only moves forward
            ' until it reaches or passes the imported reference. For example, with local A, C and
            ' imported B, the cursor stops at C, and B is treated as new.
            While (Not rsImp.EOF)
                irTarget = GBString.ConvertFromSQL(rsImp.Fields("InternalRef").Value)
                If irTarget >= irLoop Then Exit While
                rsImp.MoveNext()
            End While

            CCashState = New GCCashState
            InitCCashState(CCashState, rs, True)
            ' The imported row is recomputed against this desk's accounting data before it is
            ' stored.
            UpdateCCashState(CCashState)

            ' No matching local row: the record goes to toUpdateCashStates, which is inserted with
            ' AddNew below. A matching row goes to toAddCashStates, which is saved with Update.
            If (rsImp.EOF OrElse (irTarget <> irLoop)) Then
                toUpdateCashStates.Add(CCashState)
            Else
                toAddCashStates.Add(CCashState)
            End If

            rs.MoveNext()
        End While
        rsImp.Close()
        rs.Close()
        bRes = MDBCS.BeginTransaction()
        If (bRes) Then
            For Each ccs As GCCashState In toAddCashStates
                bRes = ccs.Update
                If (Not bRes) Then
                    Exit For
                End If
            Next

            If (bRes) Then
                For Each ccs As GCCashState In toUpdateCashStates
                    bRes = ccs.AddNew()
                    If (Not bRes) Then
                        Exit For
                    End If
                Next
            End If
            MDBCS.EndTransaction(bRes)
        End If
        MDBDAOImp.Dispose()

        Return bRes

    End Function

    Private Function ShiftExisting(pathFileName As String) As Boolean
        Return IO.File.Exists(pathFileName)
    End Function

    ''' <summary>
    ''' Returns True when the file is absent, and also when no control record exists for the
    ''' reference. damaged is set only when the file exists but cannot be read as a cash state. When
    ''' verification fails, notConformableCause receives the current global error message.
    ''' </summary>
    Private Function ShiftConformable(companyCode As String, internalRef As String, pathFileName As String,
                                      ByRef damaged As Boolean, ByRef notConformableCause As String) As Boolean
        ShiftConformable = True
        damaged = False
        If (ShiftExisting(pathFileName)) Then
            If (GSaleGSLGlobal_definst.GSL.GetSCashStateFromFile(pathFileName)) Then
                Dim scsc As New GSCashStateControl
                If (GSCashStateControl.FindSCashStateControlFromInternalRef(New GBString(companyCode), New GBString(internalRef), scsc)) Then
                    ShiftConformable = scsc.VerifySCashStateFromSCashStateControl()
                    If Not ShiftConformable Then
                        notConformableCause = GBasicGBGlobal_definst.GB.Error.message.Message
                    End If
                End If
            Else
                damaged = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Removes a cash state identified by user, cash desk model, cash desk, position number and
    ''' accounting date. It first deletes from SCashStateControl in the sale module's database,
    ''' ignoring that result, then from the local CCashState table, whose result is returned.
    ''' </summary>
    Public Function DeleteCCashState(ByRef CompanyCode As GBString, _
                     ByRef CCashState As GCCashState) As Boolean
        Dim Req As String
        Req = "DELETE FROM SCashStateControl WHERE UserCode" & CCashState.UserCode.VBtoSQLEgal()
        Req = Req & " AND CashDeskModelCode" & CCashState.CashDeskModelCode.VBtoSQLEgal()
        Req = Req & " AND CashDeskCode" & CCashState.CashDeskCode.VBtoSQLEgal()
        Req = Req & " AND PositionNumber= " & CCashState.PositionNumber
        Req = Req & " AND AccountingDate=" & GBDate.DateVBtoSQL(CCashState.AccountingDate, GBasic.GDeclaration.EDBDriverType.EDBD_MSACCESS)
        MyGGUISale.ExecuteQuery(Req)
        Req = "DELETE FROM CCashState WHERE UserCode" & CCashState.UserCode.VBtoSQLEgal()
        Req = Req & " AND CashDeskModelCode" & CCashState.CashDeskModelCode.VBtoSQLEgal()
        Req = Req & " AND CashDeskCode" & CCashState.CashDeskCode.VBtoSQLEgal()
        Req = Req & " AND PositionNumber= " & CCashState.PositionNumber
        Req = Req & " AND AccountingDate=" & GBDate.DateVBtoSQL(CCashState.AccountingDate, GBasic.GDeclaration.EDBDriverType.EDBD_MSACCESS)

        DeleteCCashState = MDBCS.ExecuteQuery(Req)

    End Function


End Class
