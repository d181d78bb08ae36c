Imports GBasic
Imports GAdmin

''' <summary>
''' The cash-state control jobs of the admin component (GADM.CheckSCashState, GADM.ControlSale) as
''' its host joins them: the control database opened first, then the accounts (central desk) or the
''' transmissions (other desks) that the states are checked against.
''' </summary>
Partial Public Class GAdminTests
    ''' <summary>
    ''' The desk the control lists are built for; it is also the desk part of the shift file names
    ''' and of the drive archive 1-C1.ZIP.
    ''' </summary>
    Private ReadOnly m_CashDesk As New GBString("C1")

    ''' <summary>
    ''' The host's part of the control jobs, once the till's database of the season is there (its
    ''' DSN saved as the till saves it) with control rows of cashier AA on model PV:
    ''' (InternalRef, CashDeskCode, PositionNumber, AccountingDate, Status, TurnOver), ...
    ''' </summary>
    Private Function Connected(Optional ByVal rows As String = "") As GControlSale
        Assert.True(Start())
        Dim file As String = m_Root.Combine("LocalDB", "S1", "GUISale.MDB")
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' The model till database is copied into the season's folder, so its DSN and the control
        ' rows below touch only this copy.
        IO.File.Copy(m_Root.Combine("LocalDB", "GUISale.MDB"), file)
        Assert.True(GDsn.MakeDsnAccess("GUISale", file).Save())
        ' The INSERT fills six columns per row; the UPDATE then sets the others on every row, the
        ' creation date taken from the accounting date and both ticket numbers set to 1.
        If rows <> "" Then m_Root.Execute("LocalDB/S1/GUISale.MDB", "INSERT INTO SCashStateControl (InternalRef, CashDeskCode, PositionNumber, AccountingDate, Status, TurnOver) VALUES " & rows &
            "; UPDATE SCashStateControl SET CompanyCode = '1', UserCode = 'AA', CashDeskModelCode = 'PV', CreationDate = AccountingDate, NumFirstTicket = 1, NumLastTicket = 1")
        Assert.True(GADM.ControlSale.ConnectGControlSale())
        ' IsCentral is read once the control database is connected; a test that sets every desk's
        ' TypeCode to 0 beforehand therefore gets the transmission engine here.
        If GADM.IsCentral Then GADM.InitGA(m_Company) Else GADM.InitGT()
        Return GADM.ControlSale
    End Function

    ''' <summary>The control rows as "ref:value" in the order of their refs ("" when none).</summary>
    Private Function Listed(Optional ByVal value As String = "ControlState") As String
        ' The value argument is spliced into the SQL as an expression; group_concat gives NULL
        ' when there are no rows, which Convert.ToString turns into an empty string, so an empty
        ' list compares equal to "".
        Return Convert.ToString(m_Root.Scalar("LocalDB/S1/GControlSale.mdb", "SELECT group_concat(InternalRef || ':' || " & value & ", ' ') FROM (SELECT * FROM CCashState ORDER BY InternalRef)"))
    End Function

    ''' <summary>A control row of cashier AA on model PV, stopped on 2026-01-10 at position 1.</summary>
    Private Function Stopped(ByVal ref As String, ByVal desk As String) As GCCashState
        Dim row As New GCCashState()
        row.CompanyCode.Value = "1"
        row.InternalRef.Value = ref
        row.UserCode.Value = "AA"
        row.CashDeskModelCode.Value = "PV"
        row.CashDeskCode.Value = desk
        ' Position 1 and the accounting date are what GetFileName turns into the day folder and
        ' the last part of the shift file name, as the desk-link test shows.
        row.PositionNumber = 1
        row.AccountingDate = #1/10/2026#
        row.Status = 1
        Return row
    End Function

    <Fact>
    Public Sub CheckSCashStateWritesWhatTheSessionHoldsElseNamesTheReceiver()
        Directory.CreateDirectory(m_Root.Combine("DB", "1", "20260110"))
        ' The shift file's name joins company, cashier, model, desk and position, matching the
        ' session that the state file below names at position 1.
        IO.File.Copy(m_Root.Combine("DB", "GSaleCashState.MDB"), m_Root.Combine("DB", "1", "20260110", "1-AA-PV-C1-1.mdb"))
        ' Two sale operations of 45 and 90 make the session's turnover 135.
        m_Root.Execute("DB/1/20260110/1-AA-PV-C1-1.mdb", "INSERT INTO SCashState (CompanyCode, InternalRef, UserCode, CashDeskCode, CashDeskModelCode, AccountingDate, CreationDate, PositionNumber, Status) VALUES ('1', 'R2', 'AA', 'C1', 'PV', '2026-01-10', '2026-01-10 08:00:00', 1, 5);" &
            "INSERT INTO SOperation (CompanyCode, SCashState_InternalRef, InternalRef, OperationType, Amount) VALUES ('1', 'R2', 1, 0, 45), ('1', 'R2', 2, 0, 90)")
        Dim file As String = m_Root.Combine("state.ini")
        ' Six lines come before the values CheckSCashState writes: the section header and the five
        ' keys of [General].
        IO.File.WriteAllText(file, "[General]" & vbCrLf & "AccountingDate=2026-01-10" & vbCrLf & "User=AA" & vbCrLf & "CashDesk=C1" & vbCrLf & "CashDeskModel=PV" & vbCrLf & "PositionNumber=1" & vbCrLf & "[Trans]" & vbCrLf & "Sender=C1" & vbCrLf)
        Assert.True(Start())
        Dim config As New GConfig()
        config.Init(file)
        Assert.True(GADM.CheckSCashState(m_Company, config))
        Dim written As String() = IO.File.ReadAllLines(file)
        ' Skip(6).Take(3) reads the three lines written straight after PositionNumber, in the
        ' order CreationDate, Status, Turnover, the turnover being 45 + 90.
        Assert.Equal({"CreationDate=2026-01-10 08:00:00", "Status=5", "Turnover=135"}, written.Skip(6).Take(3))
        Assert.DoesNotContain("Receiver", IO.File.ReadAllText(file))
        ' No session at position 2: the file goes back to its sender
        IO.File.WriteAllText(file, IO.File.ReadAllText(file).Replace("PositionNumber=1", "PositionNumber=2"))
        Assert.True(GADM.CheckSCashState(m_Company, config))
        ' With no session found, the Sender value C1 is written back as Receiver.
        Assert.Contains("Receiver=C1", IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub ControlListOfTheCentralTellsWhatIsNotStoppedOrNotAccounted()
        ' The accounts hold R3 at position 2 with status 21, while the control row R3 says
        ' position 1.
        m_Root.Execute("DB/GAccount.MDB", "INSERT INTO CashState VALUES ('1', 'R3', '2026-01-09', 'AA', 'PV', 'C1', 2, 21)")
        Dim control As GControlSale = Connected("('R1', 'C1', 0, '2026-01-10 00:00:00', 0, 90), ('R2', 'C1', 1, '2026-01-10 00:00:00', 1, 135), ('R3', 'C1', 1, '2026-01-09 00:00:00', 1, 45)")
        Assert.True(IO.File.Exists(m_Root.Combine("LocalDB", "S1", "GControlSale.mdb"))) ' from the model, on first use
        Assert.True(control.InitControlSale(m_Company, m_CashDesk, False))
        ' R1, whose status is 0, gets 1; R2, stopped but absent from the accounts, gets 3; R3,
        ' found there, gets 4.
        Assert.Equal("R1:1 R2:3 R3:4", Listed())
        Assert.Equal("R1:0/0 R2:1/1 R3:21/2", Listed("Status || '/' || PositionNumber")) ' the accounts' own
    End Sub

    <Fact>
    Public Sub ControlListOfASaleDeskTakesWhatTheTransmissionSent()
        ' TypeCode 0 on every desk makes this desk not central, so Connected opens the
        ' transmission engine and the states are checked against its AccountState table.
        m_Root.Execute("DB/GData.MDB", "UPDATE CashDesk SET TypeCode = 0")
        Directory.CreateDirectory(m_Root.Combine("LocalDB", "S1"))
        m_Root.Execute("LocalDB/S1/GTransmission.MDB", "CREATE TABLE AccountState (CompanyCode TEXT, InternalRef TEXT, PositionNumber INTEGER, AccountingDate DATETIME);" &
            "INSERT INTO AccountState VALUES ('1', 'R3', 2, '2026-01-11')")
        Assert.True(Connected("('R2', 'C1', 1, '2026-01-10 00:00:00', 1, 135), ('R3', 'C1', 1, '2026-01-09 00:00:00', 1, 45)").InitControlSale(m_Company, m_CashDesk, True))
        ' R2, not in AccountState, gets 2 here rather than the 3 a central gives; R3, found there,
        ' gets 4 with status 5 and the position 2 the transmission sent.
        Assert.Equal("R2:2 R3:4", Listed())
        Assert.Equal("R2:1/1 R3:5/2", Listed("Status || '/' || PositionNumber"))
    End Sub

    <Fact>
    Public Sub ControlRowsOfTheDesksThatSendHereAreCheckedAgainAndAResetDropsThem()
        ' Desk C2 names C1 as its MasterAccounting_Code, so C1 takes its control rows.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO CashDesk (CompanyCode, Code, Label, LockKey, TypeCode, Sale, ""Order"", MasterAccounting_Code) VALUES ('1', 'C2', 'Desk 2', 'STATION2', 0, 1, 0, 'C1')")
        Dim control As GControlSale = Connected()
        Dim received As GCCashState = Stopped("R6", "C2")
        ' AddNew writes the row straight into the control list, as one received from C2.
        Assert.True(received.AddNew())
        Assert.True(control.UpdateReceivedCashStates(m_Company, m_CashDesk))
        Assert.Equal("R6:2", Listed()) ' its shift file is not here
        Directory.CreateDirectory(m_Root.Combine("DB", "1", "20260110"))
        ' The file made here is the one GetFileName names for R6, so the next InitControlSale
        ' moves R6 from 2 to 3.
        IO.File.WriteAllText(m_Root.Combine("DB", "1", "20260110", "1-AA-PV-C2-1.mdb"), "")
        Assert.True(control.InitControlSale(m_Company, m_CashDesk, False))
        Assert.Equal("R6:3", Listed())
        ' With True the received row is dropped and the list comes back empty.
        Assert.True(control.InitControlSale(m_Company, m_CashDesk, True))
        Assert.Equal("", Listed())
    End Sub

    <Fact>
    Public Sub ControlSharedDbBringsTheOtherDesksSessionsOnceWithTheirTurnover()
        ' R5 and R6 are sessions of desk C2 and R7 one of this desk; only R5 has an operation, of
        ' 45.
        m_Root.Execute("DB/GSale.MDB", "INSERT INTO SCashState (CompanyCode, InternalRef, UserCode, CashDeskCode, CashDeskModelCode, AccountingDate, CreationDate, PositionNumber, Status) VALUES " &
            "('1', 'R5', 'AA', 'C2', 'PV', '2026-01-10', '2026-01-10 09:00:00', 0, 0), ('1', 'R6', 'AA', 'C2', 'PV', '2026-01-10', '2026-01-10 07:00:00', 1, 1), ('1', 'R7', 'AA', 'C1', 'PV', '2026-01-10', '2026-01-10 07:00:00', 0, 0);" &
            "INSERT INTO SOperation (CompanyCode, SCashState_InternalRef, InternalRef, OperationType, Amount) VALUES ('1', 'R5', 1, 0, 45)")
        Dim control As GControlSale = Connected()
        Assert.True(control.UpdateWithSharedDb(m_Company, m_CashDesk))
        Assert.Equal("R5:45 R6:0", Listed("CAST(TurnOver AS INTEGER)")) ' R7 is this desk's own, kept by its till
        m_Root.Execute("DB/GSale.MDB", "INSERT INTO SOperation (CompanyCode, SCashState_InternalRef, InternalRef, OperationType, Amount) VALUES ('1', 'R5', 2, 0, 90)")
        ' After a second operation of 90 the next call raises R5 to 135, and R5 and R6 still come
        ' out as one row each.
        Assert.True(control.UpdateWithSharedDb(m_Company, m_CashDesk))
        Assert.Equal("R5:135 R6:0", Listed("CAST(TurnOver AS INTEGER)"))
    End Sub

    <Fact>
    Public Sub ControlListSentToTheDriveComesBackFromIt()
        ' The DRIVE folder of the root is where SendControlSale writes its archive, named after
        ' company and desk.
        Directory.CreateDirectory(m_Root.Combine("DRIVE"))
        Dim control As GControlSale = Connected("('R1', 'C1', 0, '2026-01-10 00:00:00', 0, 90), ('R2', 'C1', 1, '2026-01-10 00:00:00', 1, 135)")
        Assert.True(control.InitControlSale(m_Company, m_CashDesk, False))
        Assert.True(control.SendControlSale(m_Company, m_CashDesk))
        Assert.True(IO.File.Exists(m_Root.Combine("DRIVE", "1-C1.ZIP")))
        ' The local list is spoiled after sending: R2 deleted and every turnover set to 1.
        m_Root.Execute("LocalDB/S1/GControlSale.mdb", "DELETE FROM CCashState WHERE InternalRef = 'R2'; UPDATE CCashState SET TurnOver = 1")
        Assert.True(control.ReceiveControlSale(m_Company))
        ' Both rows come back with the turnovers that were sent, so the received list takes the
        ' place of the local one.
        Assert.Equal("R1:90 R2:135", Listed("CAST(TurnOver AS INTEGER)"))
        Assert.False(Directory.Exists(m_Root.Combine("TEMP")))
    End Sub

    <Fact>
    Public Sub ControlReceiveRefusesWithoutTempFolderAnEmptyDriveAnotherSeasonOrAnotherArchive()
        Dim control As GControlSale = Connected()
        IO.File.WriteAllText(m_Root.Combine("TEMP"), "") ' no folder can be made there
        Assert.False(control.ReceiveControlSale(m_Company))
        Assert.Equal("The temporary folder could not be made.", GADM.Error.message.Message)
        IO.File.Delete(m_Root.Combine("TEMP"))
        Directory.CreateDirectory(m_Root.Combine("DRIVE"))
        Assert.False(control.ReceiveControlSale(m_Company))
        Assert.Equal("The drive is empty.", GADM.Error.message.Message)
        Dim season As String = m_Root.Combine("INI", "GSeason.ini")
        ' The list is sent while GSeason.ini names S9, so once S1 is written back the archive on
        ' the drive belongs to another season.
        IO.File.WriteAllText(season, "[Season]" & vbCrLf & "Code=S9" & vbCrLf)
        Assert.True(control.SendControlSale(m_Company, m_CashDesk))
        Assert.False(control.ReceiveControlSale(m_Company))
        Assert.Equal("The list belongs to another season.", GADM.Error.message.Message)
        IO.File.WriteAllText(season, "[Season]" & vbCrLf & "Code=S1" & vbCrLf)
        Dim files As New GCollectionString()
        files.Add(season)
        files.Add(control.strPathControlSale)
        ' This archive holds the season file, now saying S1, and the control database, so the
        ' season check passes and the archive is refused on its content.
        Assert.True(New GBGlobal().GB.ZIPFiles("", files, m_Root.Combine("DRIVE", "1-C1.ZIP"), False, False, True, "", "", GBasic.GDeclaration.EZipFactor.EZF_optimum, False))
        Assert.False(control.ReceiveControlSale(m_Company))
        Assert.Equal("The file is not a list of cash-state controls.", GADM.Error.message.Message)
    End Sub

    <Fact>
    Public Sub ControlDeleteTakesTheRowAndTheTillsControlRowOfTheSession()
        Dim control As GControlSale = Connected("('R1', 'C1', 0, '2026-01-10 00:00:00', 0, 90), ('R2', 'C1', 1, '2026-01-10 00:00:00', 1, 135)")
        Assert.True(control.InitControlSale(m_Company, m_CashDesk, False))
        ' The row passed carries only R2's keys from Stopped; R2's control row and the till's
        ' SCashStateControl row of that session both go, while R1 stays in both.
        Assert.True(control.DeleteCCashState(m_Company, Stopped("R2", "C1")))
        Assert.Equal("R1:1", Listed())
        Assert.Equal("R1", m_Root.Scalar("LocalDB/S1/GUISale.MDB", "SELECT group_concat(InternalRef) FROM SCashStateControl"))
    End Sub

    <Fact>
    Public Sub CheckDeskLinksFollowWhereTheAccountsGoAndTheShiftFileItsStatus()
        ' C0, labelled Central, has TypeCode 1 and no master; C2 sends its accounts to C1 and C3
        ' to C0.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO CashDesk (CompanyCode, Code, Label, LockKey, TypeCode, Sale, ""Order"", MasterAccounting_Code) VALUES " &
            "('1', 'C0', 'Central', 'STATION0', 1, 1, 0, ''), ('1', 'C2', 'Desk 2', 'STATION2', 0, 1, 0, 'C1'), ('1', 'C3', 'Desk 3', 'STATION3', 0, 1, 0, 'C0')")
        Assert.True(Start())
        Dim control As GControlSale = GADM.ControlSale
        Assert.False(control.IsCentralAux)
        ' From C1 only C2 is transmitted here; C1 itself, C3 whose master is C0, and the unknown
        ' C9 all give False.
        Assert.Equal({False, True, False, False}, {"C1", "C2", "C3", "C9"}.Select(Function(desk) control.IsCashDeskTranmittedHere(m_Company, New GBString(desk))))
        ' An auxiliary central takes what goes to the company's central
        m_Root.Execute("DB/GData.MDB", "UPDATE CashDesk SET TypeCode = 2 WHERE Code = 'C1'")
        ' Start runs again so the changed desk type is read; IsCentralAux then holds and C3 counts
        ' as transmitted here.
        Assert.True(Start())
        Assert.True(control.IsCentralAux)
        Assert.Equal({False, True}, {"C2", "C3"}.Select(Function(desk) control.IsCashDeskTranmittedHere(m_Company, New GBString(desk))))
        Dim row As GCCashState = Stopped("R6", "C2")
        ' A stopped row's file is root\DB\company\day
        ' folder\company-cashier-model-desk-position.mdb.
        Assert.Equal(m_Root.Path & "\DB\1\20260110\1-AA-PV-C2-1.mdb", row.GetFileName())
        row.Status = 0 ' open: no day folder, no position
        Assert.Equal(m_Root.Path & "\DB\1\1-AA-PV-C2.mdb", row.GetFileName())
    End Sub
End Class
