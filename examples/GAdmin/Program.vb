''' <summary>
''' The admin host's part: GAdminExample job [arguments] makes GAdminGlobal, runs GADM.Init, sets
''' the cash desk of this station, IsCentral and the cashier (company GADMIN_COMPANY, default 1,
''' cashier GADMIN_CASHIER, default AA) and runs the job.
''' </summary>
Module Program
    Function Main(ByVal args() As String) As Integer
        Dim GADM As GGAdmin = New GAdminGlobal().GADM
        If Not GADM.Init() Then Return Fail(GADM.Error)
        Dim GD As GData.GGData = New GData.GDGlobal().GD
        Dim company As New GBString(If(Environment.GetEnvironmentVariable("GADMIN_COMPANY"), "1"))
        GADM.CashDesk = New GData.GCashDesk()
        GD.FindMyLocalCashDesk(company, GADM.CashDesk)
        GADM.IsCentral = GADM.CashDesk.IsCentral()
        If Not GD.FindCashier(company, New GBString(If(Environment.GetEnvironmentVariable("GADMIN_CASHIER"), "AA")), GADM.Cashier) Then Return Fail(GD.Error)
        Dim a As String() = args.Skip(1).ToArray()
        Dim season As New GSeason()
        Dim ok As Boolean
        If args.Length > 0 AndAlso args(0).StartsWith("control") Then
            ' The host's part of the control jobs: the control database, and the accounts (central)
            ' or the transmissions (other desks) that the states are checked against.
            If Not GADM.ControlSale.ConnectGControlSale() Then Return Fail(GADM.Error)
            If GADM.IsCentral Then GADM.InitGA(company) Else GADM.InitGT()
        End If
        Select Case If(args.Length = 0, "init", args(0))
            Case "init"
                Console.WriteLine("Administrator {0}, central {1}", GADM.ADMConfig.Administrator.Value, GADM.IsCentral)
                ok = True
            Case "query" ' query <sql>: pass-through query on the GAdmin database
                Dim rs As GMDBResultSet = Nothing, n As Integer
                ok = GADM.ExecuteQueryWithResult(a(0), rs, n)
                While ok AndAlso Not rs.EOF
                    Console.WriteLine(String.Join(" | ", Enumerable.Range(0, rs.FieldCount).Select(Function(i) CStr(If(TypeOf rs.Fields(i).Value Is DBNull, "", rs.Fields(i).Value)))))
                    rs.MoveNext()
                End While
            Case "exec" ' exec <sql> [rollback]: pass-through statement, in a transaction
                ok = GADM.BeginTransaction() AndAlso GADM.ExecuteQuery(a(0))
                Dim keep As Boolean = ok AndAlso Not a.Contains("rollback")
                GADM.EndTransaction(keep)
            Case "reconnect" ' closes and opens every connection again
                GADM.DisconnectAll()
                GADM.DisconnectDB()
                ok = GADM.ConnectDB()
                GADM.ConnectAll()
            Case "admin" ' admin <name> <password>
                GADM.ADMConfig.Administrator.Value = a(0)
                GADM.ADMConfig.Password.Value = a(1)
                ok = GADM.ADMConfig.Update()
            Case "find" ' find <code> | current | active
                ok = If(a(0) = "current", season.FindCurrent(), If(a(0) = "active", season.FindActive(), season.Find(New GBString(a(0)))))
            Case "create", "createfrom" ' create <code> <label> <start> <end> <path> [nodata] | createfrom <model> <code> ...
                Dim model As New GSeason()
                If args(0) = "createfrom" Then
                    If Not model.Find(New GBString(a(0))) Then Return Fail(GADM.Error)
                    a = a.Skip(1).ToArray()
                End If
                Fill(season, a)
                season.path.Value = a(4)
                season.Status.Value = 1
                ok = If(args(0) = "create", season.Create(Not a.Contains("nodata")), season.CreateFrom(model))
            Case "update" ' update <code> <label> <start> <end> [path]
                ok = season.Find(New GBString(a(0)))
                If ok Then
                    Fill(season, a)
                    If a.Length > 4 Then season.path.Value = a(4)
                    ok = season.Update()
                End If
            Case "close" ' close [cleanall]: closes the current season
                ok = season.FindCurrent() AndAlso season.CloseCurrent(a.Contains("cleanall"))
            Case "setcurrent", "activate", "disconnected" ' <code>
                ok = season.Find(New GBString(a(0))) AndAlso
                    If(args(0) = "setcurrent", season.SetCurrent(), If(args(0) = "activate", season.Activate(), season.IsAllDisconnected()))
            Case "delete" ' delete <code> [data]
                ok = season.Find(New GBString(a(0))) AndAlso season.Delete(a.Contains("data"))
            Case "move" ' move <code> <folder>: the season's data, then its path
                ok = season.Find(New GBString(a(0))) AndAlso season.MoveTo(a(1))
                If ok Then
                    season.path.Value = a(1)
                    ok = season.Update()
                End If
            Case "target" ' target <folder> [move]
                ok = GADM.ChangeTarget(a(0), a.Contains("move"))
            Case "sharedtarget" ' sharedtarget <folder>
                ok = GADM.ChangeGSharedTarget(a(0))
            Case "period" ' the active season's period into the data's Config
                GADM.UpdateActiveSeasonPeriod()
                ok = True
            Case "checkstate" ' checkstate <file>: the cash-state file gets what its session holds
                Dim file As New GConfig()
                file.Init(a(0))
                ok = GADM.CheckSCashState(company, file)
            Case "control", "controlreset", "controlshared", "controlreceived" ' <desk>: the control list built, refreshed from the shared sale database, or the other desks' rows checked again
                Dim desk As New GBString(a(0))
                ok = If(args(0) = "controlshared", GADM.ControlSale.UpdateWithSharedDb(company, desk), If(args(0) = "controlreceived", GADM.ControlSale.UpdateReceivedCashStates(company, desk),
                    GADM.ControlSale.InitControlSale(company, desk, args(0) = "controlreset"))) AndAlso ListControl(GADM)
            Case "controlsend" ' controlsend <desk>: the control list to the drive, as <company>-<desk>.ZIP
                ok = GADM.ControlSale.SendControlSale(company, New GBString(a(0)))
            Case "controlreceive" ' the control lists of the drive into this one
                ok = GADM.ControlSale.ReceiveControlSale(company) AndAlso ListControl(GADM)
            Case "controldelete" ' controldelete <internal ref>: the row, and the till's control row of its session
                Dim row As GCCashState = Nothing
                ok = ListControl(GADM, a(0), row)
                If ok AndAlso row Is Nothing Then GADM.Error.InitWithString("Control row not found", GBasic.GDeclaration.EErrorLevel.EError, "Program", "controldelete", a(0))
                ok = ok AndAlso row IsNot Nothing AndAlso GADM.ControlSale.DeleteCCashState(company, row)
            Case "deskhere" ' deskhere <desk>: whether the desk's accounting data comes to this desk
                Console.WriteLine("Transmitted here {0}, auxiliary central {1}", GADM.ControlSale.IsCashDeskTranmittedHere(company, New GBString(a(0))), GADM.ControlSale.IsCentralAux)
                ok = True
            Case "resetsale", "initsale" ' the sales data of this desk (a central desk: of the company) | this desk again from the models
                Accounts(GADM, company)
                ok = If(args(0) = "resetsale", New GMReset().ResetSale(company.Value, GADM.CashDesk.Code.Value), New GMReset().InitSale(company.Value, GADM.CashDesk.Code.Value))
            Case "resetrentals"
                ok = New GMReset().ResetRentals()
            Case "resetclients" ' resetclients [sales]: every client, or only what they bought
                ok = If(a.Contains("sales"), New GMReset().ResetSalesClients(), New GMReset().ResetAllClients())
            Case "compact"
                Accounts(GADM, company)
                ok = New GMCompactDB().Compact(company.Value)
            Case "unlockaccount"
                Accounts(GADM, company)
                ok = GADM.UnLockAccount()
            Case "unlockcash" ' unlockcash <yyyy-mm-dd>: the cash states of the day
                ok = GADM.UnLockCashState(company, New GBDate(Date.Parse(a(0), Globalization.CultureInfo.InvariantCulture)))
            Case "backup", "restore" ' backup <folder> <content>[,<content>...] [<season>] | restore <backup folder> <content>... [<season>]
                ' The host's part first: the engines of accounting, invoicing and transmission that
                ' the jobs close and open again (a station without a transmission database has none).
                GADM.InitGT()
                Dim co As New GData.GCompany()
                ok = GADM.InitGA(company) AndAlso GADM.InitGI(company) AndAlso GD.FindCompany(company, co) AndAlso
                    If(a.Length > 2, season.Find(New GBString(a(2))), season.FindActive())
                Dim backup As New GBackup(If(args(0) = "backup", a(0) & "\" & GBackup.GetNewFileName(), a(0)))
                Dim contents As EBackupContent = CType([Enum].Parse(GetType(EBackupContent), a(1), True), EBackupContent)
                ' Only what the licence allows is offered: any backup's contents, or those of this backup.
                Dim offered As EBackupContent = If(args(0) = "backup", GBackup.GetAllowedContent(co), backup.GetBackupContent(co))
                If ok AndAlso (contents And Not offered) <> 0 Then
                    Console.Error.WriteLine("Not offered: " & Labels(contents And Not offered))
                    Return 1
                End If
                ok = ok AndAlso If(args(0) = "backup", backup.Archive(company.Value, season, contents), backup.Restore(company.Value, season, contents))
                If ok Then Console.WriteLine("Backup {0}: {1}", backup, Labels(backup.GetBackupContent(co)))
            Case "backups" ' backups <folder> [<season>]: newest first, each with its content; what the licence allows
                Dim co As New GData.GCompany()
                ok = GD.FindCompany(company, co)
                If ok Then
                    Console.WriteLine("Allowed: {0}", Labels(GBackup.GetAllowedContent(co)))
                    For Each backup As GBackup In GBackup.GetBackups(a(0), If(a.Length > 1, a(1), ""))
                        Console.WriteLine("{0}: {1}", backup, Labels(backup.GetBackupContent(co)))
                    Next
                End If
            Case "dbconfig" ' dbconfig account|invoicing|client|dta [askparam]: the settings of the component's database
                Dim component As IDatabaseConfigurator = GDta.GGDta.GetDatabaseConfigurator()
                If a(0) = "client" Then component = New GDsnDatabaseConfigurator(New GGCLient.GGCGlobal().GGC.DSN, True)
                If a(0) = "account" Then GADM.InitGA(company) : component = New GAccount.GAGlobal().GA
                If a(0) = "invoicing" Then GADM.InitGI(company) : component = New GInvoicing.GIGlobal().GI
                ' The window shows a database that is there (DTA's: its DSN kept on a SQL Server).
                If component.GetDSN(company.Value) Is Nothing Then
                    Console.Error.WriteLine("no database for " & a(0))
                    Return 1
                End If
                Dim backup As New GBString()
                ' Any descriptor locks the fields on a desk that has a site profile.
                GADM.ShowDBConfig(GData.GDeclaration.EDatabaseDescriptor.TransactionAccount, company, component, If(a.Contains("askparam"), GAdmin.GDeclaration.EDBCreateMode.EDBCAskParam, GAdmin.GDeclaration.EDBCreateMode.EDBCCreate), True, a(0), backup)
                Dim dsn As GDsn = component.GetDSN(company.Value)
                If dsn IsNot Nothing Then Console.WriteLine("DSN {0}: {1}", dsn.Name, dsn.FileName)
                If backup.Value <> "" Then Console.WriteLine("Backup location {0}", backup.Value)
                ok = True
            Case "dbcreate" ' the creation of a SQL Server database from a script
                GADM.ShowDBCreate()
                ok = True
            Case "dbtransfert" ' the copy of an Access database's tables into a SQL Server database
                GADM.ShowDBTransfert()
                ok = True
            Case "encryption" ' the file encryption tool
                GADM.ShowToolsEncryption()
                ok = True
            Case "cslist" ' the shift files of the company: list, analyse, delete, open, save, zip
                ok = GADM.InitGA(company) ' a central desk looks each shift up in the accounting
                If ok Then GADM.ShowCSAnalyserList(company)
            Case "accountlist" ' the cash states of the accounting, and their analysis
                ok = GADM.InitGA(company)
                If ok Then GADM.ShowAccountAnalyser(company)
            Case Else
                Console.Error.WriteLine("unknown job " & args(0))
                Return 2
        End Select
        If Not ok Then Return Fail(GADM.Error)
        If season.Code.Value <> "" Then Console.WriteLine("Season {0} ({1}) {2:yyyy-MM-dd} - {3:yyyy-MM-dd}, status {4}, path {5}, data {6}", season.Code.Value, season.Label.Value, season.StartDate.Value, season.EndDate.Value, season.Status.Value, season.path.Value, season.GetDataPath())
        Console.WriteLine("OK")
        Return 0
    End Function

    ''' <summary>The host's part before a job on the accounting, invoicing or transmission data.</summary>
    Private Sub Accounts(ByVal GADM As GGAdmin, ByVal company As GBString)
        GADM.InitGA(company)
        GADM.InitGI(company)
        GADM.InitGT()
    End Sub

    Private Sub Fill(ByVal season As GSeason, ByVal a As String())
        season.Code.Value = a(0)
        season.Label.Value = a(1)
        season.StartDate.Value = Date.Parse(a(2), Globalization.CultureInfo.InvariantCulture)
        season.EndDate.Value = Date.Parse(a(3), Globalization.CultureInfo.InvariantCulture)
    End Sub

    ''' <summary>Lists the control rows, each with the file of its session; Found gets the row of InternalRef.</summary>
    Private Function ListControl(ByVal GADM As GGAdmin, Optional ByVal InternalRef As String = "", Optional ByRef Found As GCCashState = Nothing) As Boolean
        Dim rs As DAO.Recordset = Nothing, n As Integer
        If Not GADM.ControlSale.ExecuteQueryWithResult("SELECT * FROM CCashState ORDER BY CashDeskCode, InternalRef", rs, n) Then Return False
        While Not rs.EOF
            Dim row As New GCCashState()
            row.CompanyCode.SQLToVB(rs.Fields("CompanyCode").Value)
            row.InternalRef.SQLToVB(rs.Fields("InternalRef").Value)
            row.UserCode.SQLToVB(rs.Fields("UserCode").Value)
            row.CashDeskModelCode.SQLToVB(rs.Fields("CashDeskModelCode").Value)
            row.CashDeskCode.SQLToVB(rs.Fields("CashDeskCode").Value)
            row.PositionNumber = rs.Fields("PositionNumber").Value
            row.AccountingDate = rs.Fields("AccountingDate").Value
            row.Status = rs.Fields("Status").Value
            row.ControlState = rs.Fields("ControlState").Value
            Console.WriteLine("{0} {1}-{2}-{3}-{4} position {5} {6:yyyy-MM-dd} status {7} {8} turnover {9} {10}", row.InternalRef.Value, row.CompanyCode.Value, row.UserCode.Value, row.CashDeskModelCode.Value,
                              row.CashDeskCode.Value, row.PositionNumber, row.AccountingDate, CInt(row.Status), row.ControlState, rs.Fields("TurnOver").Value, row.GetFileName())
            If row.InternalRef.Value = InternalRef Then Found = row
            rs.MoveNext()
        End While
        rs.Close()
        Return True
    End Function

    Private Function Labels(ByVal contents As EBackupContent) As String
        Return String.Join(", ", [Enum].GetValues(GetType(EBackupContent)).Cast(Of EBackupContent)().Where(Function(c) (contents And c) = c).Select(AddressOf GBackup.GetContentLabel))
    End Function

    Private Function Fail(ByVal [Error] As GError) As Integer
        Console.Error.WriteLine(If([Error] Is Nothing, "failed", [Error].ToString()))
        Return 1
    End Function
End Module
