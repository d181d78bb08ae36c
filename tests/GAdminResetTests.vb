Imports GBasic
Imports GAdmin

''' <summary>
''' The admin component's reset, compact and unlock jobs (GMReset, GMCompactDB, GGAdmin's unlocks)
''' as its host joins them (examples/GAdmin), on the sales data of company 1 laid out below.
''' </summary>
Partial Public Class GAdminTests

    ''' <summary>
    ''' The sales data: a session of desk C1 open and one stopped, the company's accounting and
    ''' invoicing (one setting, one invoice), the shared copies of C1's and C2's sessions, the
    ''' supervision and print queues, the season's transmission states and the last tickets.
    ''' </summary>
    Private Sub SalesData()
        ' The company folder DB/1 receives two session copies and the company's own accounting and
        ' invoicing files, so each reset test can check which of them a job removes and which it
        ' keeps.
        Dim company As String = m_Root.Combine("DB", "1")
        ' The dated subfolder holds the stopped session, whose file name ends in its position
        ' number "-1", the same naming the unlock test uses for positions 1 to 4.
        Directory.CreateDirectory(Path.Combine(company, "20260110"))
        ' Both session files are copies of the same GSaleCashState template, and their names join
        ' the company, user, model and desk codes of the SCashState rows inserted below.
        File.Copy(m_Root.Combine("DB", "GSaleCashState.MDB"), Path.Combine(company, "1-AA-PV-C1.mdb"))
        File.Copy(m_Root.Combine("DB", "GSaleCashState.MDB"), Path.Combine(company, "20260110", "1-AA-PV-C1-1.mdb"))
        File.Copy(m_Root.Combine("DB", "GAccount.MDB"), Path.Combine(company, "GAccount.MDB"))
        File.Copy(m_Root.Combine("DB", "GInvoicing.MDB"), Path.Combine(company, "GInvoicing.MDB"))
        ' The database holds one Config row, one AdjAccount row and one Invoice row, so the
        ' central reset's expected "1 1 0" shows that the settings survive and only the invoices
        ' go.
        m_Root.Execute("DB/1/GInvoicing.MDB", "INSERT INTO Config VALUES (1, 30); INSERT INTO AdjAccount VALUES ('1', 'A', 'Adjust', '658'); INSERT INTO Invoice (CompanyCode, Code) VALUES ('1', 'F1')")
        ' Shared session rows for desks C1 and C2 let the tests tell a central reset, which clears
        ' both, from a reset on another desk, which leaves C2's row.
        m_Root.Execute("DB/GSale.MDB", "INSERT INTO SCashState (CompanyCode, InternalRef, UserCode, CashDeskCode, CashDeskModelCode) VALUES ('1', 'R1', 'AA', 'C1', 'PV'), ('1', 'R2', 'AA', 'C2', 'PV')")
        ' A last ticket number of 41 for C1, which the central reset must delete.
        m_Root.Execute("DB/GDevice.MDB", "INSERT INTO LastTicketNumber VALUES ('1', 'C1', 41)")
        ' One request file in each of the three queue folders; the reset tests expect these
        ' folders to end up empty.
        For Each queued As String In {"Supervision", "PRINT/WAIT", "PRINT/INPROCESS"}
            Directory.CreateDirectory(m_Root.Combine(queued))
            File.WriteAllText(m_Root.Combine(queued, "C1_1_1_0.REQ"), "")
        Next
        ' The season S1 has its own local folder with two files, and a reset keeps only
        ' GTransmission.MDB there, with its state tables emptied.
        Directory.CreateDirectory(m_Root.Combine("LocalDB", "S1"))
        File.Copy(m_Root.Combine("LocalDB", "GUISale.MDB"), m_Root.Combine("LocalDB", "S1", "GUISale.MDB"))
        File.Copy(m_Root.Combine("LocalDB", "GTransmission.MDB"), m_Root.Combine("LocalDB", "S1", "GTransmission.MDB"))
        ' A row in each of the three state tables; one test drops AccountState so that clearing it
        ' fails.
        m_Root.Execute("LocalDB/S1/GTransmission.MDB", "INSERT INTO AccountState VALUES ('1', 'R1', 1, '2026-01-10'); INSERT INTO SCTransmissionState VALUES ('1', 'R1', 4, '2026-01-10'); INSERT INTO TransmissionState VALUES ('T1', 4, '2026-01-10')")
        ' This appended section lets the central reset test see LastTicketProducedRead come back
        ' as 0 instead of 41.
        File.AppendAllText(m_Root.Combine("LocalIni", "GBasic.INI"), "[Sale]" & vbCrLf & "LastTicketProduced=41" & vbCrLf)
    End Sub

    ''' <summary>The host's part before a job on the accounting, invoicing or transmission data; True when all three open.</summary>
    Private Function Accounts() As Boolean
        ' And, unlike AndAlso, evaluates all three calls, so a failure to open the accounting does
        ' not stop the invoicing and transmission from being opened.
        Return GADM.InitGA(m_Company) And GADM.InitGI(m_Company) And GADM.InitGT()
    End Function

    ''' <summary>The accounting and invoicing of company 1 on the SQL Server LOCAL (DSNs of that server, kept once the roots are read).</summary>
    Private Sub AccountsOnTheServer(ByVal ParamArray databases() As String)
        ' The server named LOCAL is a folder under the root, and each DSN names its database as
        ' the DSN name plus the company code, for example GAccount gives GAccount1, which matches
        ' the file names copied below.
        Directory.CreateDirectory(m_Root.Combine("SQLSERVER", "LOCAL"))
        For Each dsnName As String In {"GAccount", "GInvoicing"}
            Dim dsn As New GDsn()
            dsn.InitSQLServer(dsnName, "LOCAL", dsnName & "1")
            Assert.True(dsn.Save())
        Next
        ' Only the databases passed in are copied, so a caller can leave one out, as the failing
        ' test does with the accounting.
        For Each database As String In databases
            File.Copy(m_Root.Combine("DB", database & ".MDB"), m_Root.Combine("SQLSERVER", "LOCAL", database & "1.MDB"))
        Next
    End Sub

    ''' <summary>
    ''' The names are sorted so that array comparisons do not depend on the order the file system
    ''' returns them in, and subfolders are listed alongside files.
    ''' </summary>
    Private Function Files(ByVal ParamArray folder() As String) As String()
        Return Directory.GetFileSystemEntries(m_Root.Combine(folder)).Select(AddressOf Path.GetFileName).OrderBy(Function(name) name).ToArray()
    End Function

    <Fact>
    Public Sub ResetSaleOnTheCentralDeskEmptiesTheCompanysSalesAndKeepsTheInvoicingSettings()
        SalesData()
        Assert.True(Start())
        Accounts()
        ' The constructor marked every cash desk with TypeCode 1, so this reset runs as the
        ' central desk.
        Assert.True(New GMReset().ResetSale("1", "C1"))
        ' Only the invoicing file remains in DB/1, so both session files, the dated folder and the
        ' accounting file are gone.
        Assert.Equal({"GInvoicing.MDB"}, Files("DB", "1"))
        ' The three counts are joined into one string, so a single assertion checks Config,
        ' AdjAccount and Invoice together.
        Assert.Equal("1 1 0", m_Root.Scalar("DB/1/GInvoicing.MDB", "SELECT (SELECT COUNT(*) FROM Config) || ' ' || (SELECT COUNT(*) FROM AdjAccount) || ' ' || (SELECT COUNT(*) FROM Invoice)"))
        Assert.Equal(0L, m_Root.Scalar("DB/GSale.MDB", "SELECT COUNT(*) FROM SCashState"))
        ' All three queue folders must be empty.
        Assert.Empty(Files("Supervision").Concat(Files("PRINT", "WAIT")).Concat(Files("PRINT", "INPROCESS")))
        Assert.Equal({"GTransmission.MDB"}, Files("LocalDB", "S1"))
        ' The sum is 0 only when all three state tables are empty.
        Assert.Equal(0L, m_Root.Scalar("LocalDB/S1/GTransmission.MDB", "SELECT (SELECT COUNT(*) FROM AccountState) + (SELECT COUNT(*) FROM SCTransmissionState) + (SELECT COUNT(*) FROM TransmissionState)"))
        Assert.Equal(0L, m_Root.Scalar("DB/GDevice.MDB", "SELECT COUNT(*) FROM LastTicketNumber"))
        ' Starting at -1 means the assertion fails if the read never assigns the value.
        Dim last As Integer = -1
        Assert.True(New GBGlobal().GB.LastTicketProducedRead(last))
        Assert.Equal(0, last)
    End Sub

    <Fact>
    Public Sub ResetSaleOnAnotherDeskResetsItsOwnSessionsAndAllTheCompanysFiles()
        SalesData()
        ' TypeCode 0 makes this station's desk non-central, which the next assertion after Start
        ' confirms.
        m_Root.Execute("DB/GData.MDB", "UPDATE CashDesk SET TypeCode = 0")
        Assert.True(Start())
        Assert.False(GADM.IsCentral)
        Accounts()
        Assert.True(New GMReset().ResetSale("1", "C1"))
        ' Unlike the central reset, the reset on another desk also removes the invoicing file,
        ' leaving the company folder empty.
        Assert.Empty(Files("DB", "1"))
        ' Only C1's shared session row is removed, so the rows that remain concatenate to "C2".
        Assert.Equal("C2", m_Root.Scalar("DB/GSale.MDB", "SELECT group_concat(CashDeskCode) FROM SCashState"))
        Assert.Equal({"GTransmission.MDB"}, Files("LocalDB", "S1"))
        Assert.Empty(Files("PRINT", "WAIT"))
    End Sub

    <Fact>
    Public Sub ResetSaleDropsTheServerDatabasesAndLeavesTheInvoicingFile()
        SalesData()
        Assert.True(Start())
        ' Both databases are on the server here, so the reset acts on the server files and leaves
        ' the invoicing file in DB/1 untouched.
        AccountsOnTheServer("GAccount", "GInvoicing")
        Accounts()
        Assert.True(New GMReset().ResetSale("1", "C1"))
        Assert.Empty(Files("SQLSERVER", "LOCAL"))
        ' The file's invoice is still there, which shows that the reset did not touch this file.
        Assert.Equal(1L, m_Root.Scalar("DB/1/GInvoicing.MDB", "SELECT COUNT(*) FROM Invoice"))
    End Sub

    <Fact>
    Public Sub ResetSaleFailsWhenATransmissionStateCannotBeCleared()
        SalesData()
        ' Without this table, clearing the transmission states fails and ResetSale returns False.
        m_Root.Execute("LocalDB/S1/GTransmission.MDB", "DROP TABLE AccountState")
        Assert.True(Start())
        Accounts()
        Assert.False(New GMReset().ResetSale("1", "C1"))
    End Sub

    <Fact>
    Public Sub ResetSaleFailsWhenTheAccountingOrTheInvoicingCannotBeReset()
        SalesData()
        Assert.True(Start())
        ' Accounts shows exactly one box, for the missing accounting database, and returns False.
        AccountsOnTheServer("GInvoicing") ' no accounting database on the server
        Dim ok As Boolean
        Assert.Single(Boxes(AddressOf Accounts, ok))
        Assert.False(ok)
        Assert.False(New GMReset().ResetSale("1", "C1"))
        ' The failure is reported through the component's error, not a box.
        Assert.Equal("Database not found", GADM.Error.message.Message)
        ' Although the reset fails on the accounting, the invoicing database on the server is
        ' dropped.
        Assert.Empty(Files("SQLSERVER", "LOCAL")) ' the invoicing is reset all the same
        ' On Access, without the company's invoicing file
        File.Delete(m_Root.Combine("LocalIni", "ODBC.INI"))
        File.Delete(m_Root.Combine("DB", "1", "GInvoicing.MDB"))
        ' Start runs again, so the component rereads its settings after the files change.
        Assert.True(Start())
        Assert.False(New GMReset().ResetSale("1", "C1"))
        ' Even when the reset fails, the company folder ends up empty.
        Assert.Empty(Files("DB", "1"))
    End Sub

    <Fact>
    Public Sub InitSaleRebuildsTheDeskFromTheModelsAndTheSeasonsLocalFiles()
        SalesData()
        ' The season's transmission file gets a Season table, and the count below reads this table
        ' from the station's copy, which only works if that copy came from the season.
        m_Root.Execute("LocalDB/S1/GTransmission.MDB", "CREATE TABLE Season (Code TEXT)")
        Directory.CreateDirectory(m_Root.Combine("LocalIni", "S1"))
        ' A local season ini is placed in LocalIni/S1, and the test later expects it in LocalIni,
        ' with the S1 folder gone.
        File.WriteAllText(m_Root.Combine("LocalIni", "S1", "Season.ini"), "")
        Directory.CreateDirectory(m_Root.Combine("LocalIni", "GUISALE"))
        ' WorkTrans holds one file, and InitSale must leave the folder empty.
        Directory.CreateDirectory(m_Root.Combine("WorkTrans"))
        File.WriteAllText(m_Root.Combine("WorkTrans", "T1.txt"), "")
        Assert.True(Start())
        Accounts()
        Assert.True(New GMReset().InitSale("1", "C1"))
        ' The constructor loaded example data into GData.MDB after taking the ModelDB copy, so an
        ' empty Company table shows that the file was replaced from the models.
        Assert.Equal(0L, m_Root.Scalar("DB/GData.MDB", "SELECT COUNT(*) FROM Company")) ' the model's
        Assert.False(Directory.Exists(m_Root.Combine("DB", "1")))
        Assert.False(File.Exists(m_Root.Combine("INI", "GSeason.ini")))
        Assert.False(Directory.Exists(m_Root.Combine("LocalDB", "S1")))
        Assert.False(Directory.Exists(m_Root.Combine("LocalIni", "S1")))
        Assert.False(Directory.Exists(m_Root.Combine("LocalIni", "GUISALE")))
        Assert.True(File.Exists(m_Root.Combine("LocalIni", "Season.ini")))
        ' The station's transmission database is the season's, its states emptied
        Assert.Equal(0L, m_Root.Scalar("LocalDB/GTransmission.MDB", "SELECT (SELECT COUNT(*) FROM Season) + (SELECT COUNT(*) FROM AccountState)"))
        Assert.Empty(Files("PRINT", "INPROCESS").Concat(Files("WorkTrans")))
    End Sub

    <Fact>
    Public Sub ResetRentalsEmptiesTheRentalsAndFailsWithoutTheirDatabase()
        ' The database gets one rental and one guarantee, and both tables must be empty after the
        ' reset.
        m_Root.Execute("DB/GGRental.MDB", "INSERT INTO Rental (InternalRef, CompanyCode, ClientCode, ArticleCode, TicketCode) VALUES ('R1', '1', 'K1', 'A', 'T'); INSERT INTO Guarantee (CompanyCode, ClientCode, PaymentTypeCode, Amount, GuaranteeDate) VALUES ('1', 'K1', 'P', 10, '2026-01-10')")
        Assert.True(Start())
        Assert.True(New GMReset().ResetRentals())
        Assert.Equal(0L, m_Root.Scalar("DB/GGRental.MDB", "SELECT (SELECT COUNT(*) FROM Rental) + (SELECT COUNT(*) FROM Guarantee)"))
        ' Once its database is deleted, ResetRentals returns False.
        File.Delete(m_Root.Combine("DB", "GGRental.MDB"))
        Assert.False(New GMReset().ResetRentals())
    End Sub

    <Fact>
    Public Sub ResetClientsDropsWhatTheyBoughtAndWithAllClientsTheClients()
        ' The database gets one client and one order for that client.
        m_Root.Execute("DB/GGCLient.MDB", "INSERT INTO Client (CompanyCode, Code, Name) VALUES ('1', 'K1', 'Doe'); INSERT INTO ClientOrder (CompanyCode, Code, Client_Code) VALUES ('1', 'O1', 'K1')")
        Assert.True(Start())
        Assert.True(New GMReset().ResetSalesClients())
        ' The result "1 0" shows that ResetSalesClients keeps the client and drops its order, and
        ' only ResetAllClients then removes the client.
        Assert.Equal("1 0", m_Root.Scalar("DB/GGCLient.MDB", "SELECT (SELECT COUNT(*) FROM Client) || ' ' || (SELECT COUNT(*) FROM ClientOrder)"))
        Assert.True(New GMReset().ResetAllClients())
        Assert.Equal(0L, m_Root.Scalar("DB/GGCLient.MDB", "SELECT COUNT(*) FROM Client"))
    End Sub

    <Fact>
    Public Sub CompactGivesBackTheSpaceOfTheDatabasesAndStopsAtAMissingOne()
        SalesData()
        ' The table is filled with 5000 rows of 200 hex characters each and then emptied, which
        ' leaves free pages that make the file large before compacting.
        m_Root.Execute("DB/GData.MDB", "CREATE TABLE Junk (Text TEXT); WITH RECURSIVE n(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM n WHERE i < 5000) INSERT INTO Junk SELECT hex(randomblob(100)) FROM n; DELETE FROM Junk")
        Dim before As Long = New FileInfo(m_Root.Combine("DB", "GData.MDB")).Length
        Assert.True(Start())
        Accounts()
        Assert.True(New GMCompactDB().Compact("1"))
        ' Compacting must give back more than half of the file's size.
        Assert.True(New FileInfo(m_Root.Combine("DB", "GData.MDB")).Length < before \ 2)
        ' Compacting keeps every file and the dated folder of the company.
        Assert.Equal({"1-AA-PV-C1.mdb", "20260110", "GAccount.MDB", "GInvoicing.MDB"}, Files("DB", "1"))
        ' With the accounting file gone, Compact shows one box and returns False.
        File.Delete(m_Root.Combine("DB", "1", "GAccount.MDB"))
        Dim ok As Boolean = True
        Assert.Single(Boxes(Function() New GMCompactDB().Compact("1"), ok))
        Assert.False(ok)
        ' After the failed compact, the sale connection is open again.
        Assert.True(New GSale.GSLGlobal().GSL.IsConnected()) ' connected again
    End Sub

    <Fact>
    Public Sub UnlockAccountTakesAwayTheAccountingLocks()
        ' One accounting lock row, which UnLockAccount must remove.
        m_Root.Execute("DB/GAccount.MDB", "INSERT INTO AccountLock VALUES ('1', 'R1', '2026-01-10')")
        Assert.True(Start())
        Accounts()
        Assert.True(GADM.UnLockAccount())
        Assert.Equal(0L, m_Root.Scalar("DB/GAccount.MDB", "SELECT COUNT(*) FROM AccountLock"))
    End Sub

    <Fact>
    Public Sub UnlockCashStateSkipsTheCanceledAndPrintedStatesAndStopsAtAFailure()
        Dim day As String = m_Root.Combine("DB", "1", "20260110")
        Directory.CreateDirectory(day)
        ' Positions 1 and 4 stopped, 2 canceled (128), 3 printed (256); each locked by another station
        For Each state As Integer() In {New Integer() {1, 1}, New Integer() {2, 129}, New Integer() {3, 257}, New Integer() {4, 1}}
            ' The file suffix equals the row's PositionNumber, so the session for position 2 is
            ' the file ending in "-2".
            Dim session As String = String.Format("DB/1/20260110/1-AA-PV-C1-{0}.mdb", state(0))
            File.Copy(m_Root.Combine("DB", "GSaleCashState.MDB"), m_Root.Combine(session))
            ' Each session also gets a lock held by another station, which the unlock removes only
            ' for the positions it does not skip.
            m_Root.Execute(session, String.Format("INSERT INTO SCashState (CompanyCode, InternalRef, UserCode, CashDeskCode, CashDeskModelCode, AccountingDate, PositionNumber, Status) VALUES ('1', 'R{0}', 'AA', 'C1', 'PV', '2026-01-10 00:00:00', {0}, {1}); INSERT INTO SLock VALUES ('OTHER', 'BB', '2026-01-10')", state(0), state(1)))
        Next
        ' The lock counts of positions 1 to 4 are joined in order with spaces, so "0 1 1 0" means
        ' positions 2 and 3 kept their locks.
        Dim locks As Func(Of String) = Function() String.Join(" ", Enumerable.Range(1, 4).Select(Function(i) m_Root.Scalar(String.Format("DB/1/20260110/1-AA-PV-C1-{0}.mdb", i), "SELECT COUNT(*) FROM SLock")))
        Assert.True(Start())
        Assert.True(GADM.UnLockCashState(m_Company, New GBDate(#1/10/2026#)))
        Assert.Equal("0 1 1 0", locks())
        ' On a day with no session files, the job has nothing to do and still returns True.
        Assert.True(GADM.UnLockCashState(m_Company, New GBDate(#1/11/2026#))) ' none that day
        m_Root.Execute("DB/1/20260110/1-AA-PV-C1-1.mdb", "DROP TABLE SLock")
        m_Root.Execute("DB/1/20260110/1-AA-PV-C1-4.mdb", "INSERT INTO SLock VALUES ('OTHER', 'BB', '2026-01-10')")
        ' Position 1 now fails, and position 4, locked again, keeps its lock, so the job stops at
        ' the failure instead of going on to later positions.
        Assert.False(GADM.UnLockCashState(m_Company, New GBDate(#1/10/2026#)))
        Assert.Equal(1L, m_Root.Scalar("DB/1/20260110/1-AA-PV-C1-4.mdb", "SELECT COUNT(*) FROM SLock"))
    End Sub
End Class
