Imports GBasic
Imports GAdmin

''' <summary>
''' The admin component's jobs (part 003) through GGAdmin and GSeason as its host joins them
''' (examples/GAdmin), on a fresh root holding the till's example data, this station's desk
''' central, with the season models that the start makes.
''' </summary>
Partial Public Class GAdminTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own fresh TestRoot.
    ''' </summary>
    Private ReadOnly m_Root As New TestRoot()
    Private ReadOnly m_Seasons As String = m_Root.Combine("Seasons")
    Private ReadOnly m_Company As New GBString("1")
    ''' <summary>
    ''' Start sets this field, and every call to Start replaces the previous instance.
    ''' </summary>
    Private GADM As GGAdmin

    Public Sub New()
        ' The models are copied before the example data is loaded below, so ModelDB's GData.MDB
        ' stays without that data, which InitSale relies on.
        CopyFolder(m_Root.Combine("DB"), m_Root.Combine("ModelDB"))
        CopyFolder(m_Root.Combine("INI"), m_Root.Combine("ModelINI"))
        ' The example data script comes from the test's output folder, and TypeCode 1 on every
        ' desk makes this station's desk central.
        m_Root.Execute("DB/GData.MDB", File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GUISale-data.sql")) & "UPDATE CashDesk SET TypeCode = 1;")
    End Sub

    ''' <summary>
    ''' Only top-level files are copied, not subfolders, and File.Copy throws if a file already
    ''' exists in the target.
    ''' </summary>
    Private Shared Sub CopyFolder(ByVal source As String, ByVal target As String)
        Directory.CreateDirectory(target)
        For Each found As String In Directory.GetFiles(source)
            File.Copy(found, Path.Combine(target, Path.GetFileName(found)))
        Next
    End Sub

    ''' <summary>The host's part: the component started, this station's desk and whether it is central.</summary>
    Private Function Start() As Boolean
        ' Clearing InitOK makes Init do its full setup again, which lets a test call Start a
        ' second time to reread changed files.
        GAdmin.GGlobal.InitOK = False ' a new process
        GADM = New GAdminGlobal().GADM
        ' If Init fails, the method returns False before the desk is looked up, so the caller only
        ' sees the result and any boxes.
        If Not GADM.Init() Then Return False
        GADM.CashDesk = New GData.GCashDesk()
        Assert.True(New GData.GDGlobal().GD.FindMyLocalCashDesk(New GBString("1"), GADM.CashDesk))
        ' IsCentral comes from the desk found for company 1, which is central unless the test
        ' changed TypeCode.
        GADM.IsCentral = GADM.CashDesk.IsCentral()
        Return True
    End Function

    ''' <summary>Runs a job, noting and closing (or answering) each message box that it shows.</summary>
    Private Shared Function Boxes(ByVal job As Func(Of Boolean), ByRef result As Boolean, Optional ByVal answer As Action(Of Form) = Nothing) As List(Of String)
        Dim shown As New List(Of String)
        Dim done As Boolean
        ' A VB lambda cannot use a ByRef parameter, so the job's result goes into the local done
        ' and is copied to result afterwards.
        TestRoot.Answering(Sub() done = job(), Sub(box)
                                                    shown.Add(GUISaleTests.MessageBoxText(box))
                                                    ' By default each box is closed, and a caller can
                                                    ' pass answer to click a button instead.
                                                    If answer Is Nothing Then box.Close() Else answer(box)
                                                End Sub)
        result = done
        Return shown
    End Function

    ''' <summary>The current season S1, kept in the seasons folder once it is closed.</summary>
    Private Function Current() As GSeason
        Dim s1 As New GSeason()
        Assert.True(s1.FindCurrent())
        ' Pointing the current season at the Seasons folder and saving it decides where
        ' CloseCurrent and CreateFrom place its data.
        s1.path.Value = m_Seasons
        Assert.True(s1.Update())
        Return s1
    End Function

    Private Function NewSeason(ByVal code As String) As GSeason
        ' The season is only filled in, not saved: Create or CreateFrom stores it.
        Dim season As New GSeason()
        season.Code.Value = code
        season.Label.Value = "Season " & code
        season.StartDate.Value = #12/1/2026#
        season.EndDate.Value = #4/30/2027#
        season.path.Value = m_Seasons
        season.Status.Value = 1
        Return season
    End Function

    Private Function Created(ByVal code As String) As GSeason
        Dim season As GSeason = NewSeason(code)
        ' Create(True) also makes the season's folder from the models, unlike Create(False) used
        ' in the delete test.
        Assert.True(season.Create(True))
        Return season
    End Function

    <Fact>
    Public Sub InitOpensTheAdminDatabaseAndReadsTheAdministrator()
        Assert.True(Start())
        Assert.Equal("admin", GADM.ADMConfig.Administrator.Value)
        Assert.True(GADM.IsCentral)
    End Sub

    <Fact>
    Public Sub InitSaysWhichFileIsMissingAndRefusesAConfigOfTwoRows()
        Dim ok As Boolean = True
        Dim ini As String = m_Root.Combine("Admin", "GAdmin.ini")
        Dim settings As String = File.ReadAllText(ini)
        ' Renaming the key makes Init report GAdmin.ini as missing, in a single box.
        File.WriteAllText(ini, settings.Replace("Message=", "Messages="))
        Assert.Equal({"File not found: GAdmin.ini"}, Boxes(AddressOf Start, ok))
        Assert.False(ok)
        File.WriteAllText(ini, settings)
        File.Move(m_Root.Combine("Admin", "GAdmin.mdb"), m_Root.Combine("Admin", "GAdmin.old"))
        Assert.Equal({"File not found: GAdmin.mdb"}, Boxes(AddressOf Start, ok))
        File.Move(m_Root.Combine("Admin", "GAdmin.old"), m_Root.Combine("Admin", "GAdmin.mdb"))
        ' A second Config row makes Init fail, so Start returns False.
        m_Root.Execute("Admin/GAdmin.mdb", "INSERT INTO Config VALUES ('other', '')")
        Assert.False(Start())
    End Sub

    <Fact>
    Public Sub PassThroughStatementsRollBackAndTheConnectionsOpenAgain()
        Assert.True(Start())
        ' AndAlso skips the update if the transaction did not begin.
        Assert.True(GADM.BeginTransaction() AndAlso GADM.ExecuteQuery("UPDATE Config SET Administrator = 'other'"))
        ' EndTransaction(False) rolls back, so Administrator still reads "admin" after
        ' reconnecting.
        GADM.EndTransaction(False)
        ' The connections are closed in the reverse order of opening, and ConnectDB must succeed
        ' before ConnectAll.
        GADM.DisconnectAll()
        GADM.DisconnectDB()
        Assert.True(GADM.ConnectDB())
        GADM.ConnectAll()
        Dim rows As GMDBResultSet = Nothing, count As Integer
        Assert.True(GADM.ExecuteQueryWithResult("SELECT Administrator FROM Config", rows, count))
        Assert.Equal("admin", rows.Fields(0).Value)
    End Sub

    <Fact>
    Public Sub TheAdminCredentialsAreKept()
        Assert.True(Start())
        GADM.ADMConfig.Administrator.Value = "boss"
        GADM.ADMConfig.Password.Value = "secret"
        ' The saved credentials are read back by the second Start, which proves that they were
        ' written to the admin database.
        Assert.True(GADM.ADMConfig.Update())
        Assert.True(Start())
        Assert.Equal("boss", GADM.ADMConfig.Administrator.Value)
        Assert.Equal("secret", GADM.ADMConfig.Password.Value)
    End Sub

    <Fact>
    Public Sub FindTakesTheActiveSeasonFromItsDataAndRefusesAnUnknownOne()
        Assert.True(Start())
        Dim season As New GSeason()
        Assert.True(season.FindActive()) ' central: the code of INI\GSeason.ini
        Assert.Equal("S1", season.Code.Value)
        Assert.True(season.isCurrent())
        Assert.False(season.Find(New GBString("S9")))
        Assert.Equal("La saison ne fait pas partie de la liste des saisons", GADM.Error.message.Message)
        ' With only a section header and no code, FindActive fails with the missing-code message.
        File.WriteAllText(m_Root.Combine("INI", "GSeason.ini"), "[Season]" & vbCrLf)
        Assert.True(Start())
        Assert.False(season.FindActive())
        Assert.Equal("Le code de la saison est manquant (vérifier GSeason.ini)", GADM.Error.message.Message)
    End Sub

    <Fact>
    Public Sub CreateMakesTheSeasonFolderFromTheModels()
        Assert.True(Start())
        Created("S2")
        Dim folder As String = Path.Combine(m_Seasons, "S2")
        ' The new season folder has exactly a DB and an INI subfolder.
        Assert.Equal({"DB", "INI"}, Directory.GetDirectories(folder).Select(AddressOf Path.GetFileName).OrderBy(Function(name) name))
        Assert.True(File.Exists(Path.Combine(folder, "DB", "GData.MDB")))
        ' GBasic.ini is copied from the INI models, while GSeason.ini is written with the new
        ' season's code.
        Assert.Contains("Language=", File.ReadAllText(Path.Combine(folder, "INI", "GBasic.ini")))
        Assert.Contains("Code=S2", File.ReadAllText(Path.Combine(folder, "INI", "GSeason.ini")))
        Assert.True(New GSeason().Find(New GBString("S2")))
    End Sub

    <Fact>
    Public Sub CreateFromMovesThePeriodsToTheNewSeason()
        ' The current data holds a last ticket number, and the new season's copy must hold none.
        m_Root.Execute("DB/GDevice.MDB", "INSERT INTO LastTicketNumber VALUES ('1', 'C1', 41)")
        Assert.True(Start())
        Assert.True(NewSeason("S2").CreateFrom(Current()))
        ' A year later (365 days from 2025-12-01) and cut at the new season's end
        Assert.Equal("2000-12-31 00:00:00 2027-04-30 23:59:59", m_Root.Scalar("Seasons/S2/DB/GData.MDB", "SELECT StartDate || ' ' || EndDate FROM Period"))
        ' The Config start date of the new season's data is its own StartDate.
        Assert.Equal(#12/1/2026#, CDate(m_Root.Scalar("Seasons/S2/DB/GData.MDB", "SELECT StartDate FROM Config")))
        Assert.Equal(0L, m_Root.Scalar("Seasons/S2/DB/GDevice.MDB", "SELECT COUNT(*) FROM LastTicketNumber"))
        Assert.Contains("Code=S2", File.ReadAllText(m_Root.Combine("Seasons", "S2", "INI", "GSeason.ini")))
    End Sub

    <Fact>
    Public Sub CreateFromKeepsOnlyTheInvoicingSettingsOfEachCompany()
        For Each company As String In {"1", "2"}
            Directory.CreateDirectory(m_Root.Combine("DB", company))
            ' Each of companies 1 and 2 gets an invoicing file with one setting and one invoice.
            File.Copy(m_Root.Combine("DB", "GInvoicing.MDB"), m_Root.Combine("DB", company, "GInvoicing.MDB"))
            m_Root.Execute("DB/" & company & "/GInvoicing.MDB", "INSERT INTO Config VALUES (1, 30); INSERT INTO Invoice (CompanyCode, Code) VALUES ('1', 'F1')")
        Next
        Assert.True(Start())
        Assert.True(NewSeason("S2").CreateFrom(Current()))
        For Each company As String In {"1", "2"}
            Assert.Equal(1L, m_Root.Scalar("Seasons/S2/DB/" & company & "/GInvoicing.mdb", "SELECT COUNT(*) FROM Config"))
            Assert.Equal(0L, m_Root.Scalar("Seasons/S2/DB/" & company & "/GInvoicing.mdb", "SELECT COUNT(*) FROM Invoice"))
        Next
    End Sub

    <Fact>
    Public Sub UpdateWritesTheActiveSeasonsLabelIntoItsData()
        Assert.True(Start())
        Dim s1 As GSeason = Current()
        s1.Label.Value = "Winter"
        ' Updating the active season writes its label both to INI/GSeason.ini and to the Season
        ' table of the admin database.
        Assert.True(s1.Update())
        Assert.Contains("Label=Winter", File.ReadAllText(m_Root.Combine("INI", "GSeason.ini")))
        Assert.Equal("Winter", m_Root.Scalar("Admin/GAdmin.mdb", "SELECT Label FROM Season WHERE Code = 'S1'"))
    End Sub

    ''' <summary>The accounting database of company 1 on a SQL Server, LOCAL.</summary>
    Private Sub AccountingOnTheServer()
        ' This ini sends the accounting to the server LOCAL, and GAccount1.MDB in that folder is
        ' company 1's accounting database.
        File.WriteAllText(m_Root.Combine("INI", "GAccount.ini"), "[Database]" & vbCrLf & "DriverType=SQL" & vbCrLf & "Server=LOCAL" & vbCrLf)
        Directory.CreateDirectory(m_Root.Combine("DB", "1"))
        Directory.CreateDirectory(m_Root.Combine("SQLSERVER", "LOCAL"))
        m_Root.Execute("SQLSERVER/LOCAL/GAccount1.MDB", "CREATE TABLE CashState (InternalRef TEXT)")
    End Sub

    <Fact>
    Public Sub CloseCurrentMovesTheDataToTheSeasonFolderAndNamesTheServerDatabaseAfterIt()
        AccountingOnTheServer()
        Assert.True(Start())
        Dim s1 As GSeason = Current()
        ' After CloseCurrent, the status is 3, the root's DB folder is gone, the working path is
        ' the season's folder and the server database is named with a _S1 suffix.
        Assert.True(s1.CloseCurrent(False))
        Assert.Equal(3, s1.Status.Value)
        Assert.True(File.Exists(Path.Combine(m_Seasons, "S1", "DB", "GData.MDB")))
        Assert.False(Directory.Exists(m_Root.Combine("DB")))
        ' Backslashes are turned into slashes and both paths made full before they are compared.
        Assert.Equal(Path.GetFullPath(Path.Combine(m_Seasons, "S1")), Path.GetFullPath(GBasicCS.GG7.GetGPath().Replace("\", "/")))
        Assert.True(File.Exists(m_Root.Combine("SQLSERVER", "LOCAL", "GAccount1_S1.MDB")))
    End Sub

    <Fact>
    Public Sub SetCurrentBringsTheDataBackAndTheServerDatabaseItsName()
        AccountingOnTheServer()
        Assert.True(Start())
        Dim s1 As GSeason = Current()
        Assert.True(s1.CloseCurrent(False))
        ' SetCurrent undoes the close: the data returns to the root, the path is the root again,
        ' the server database loses its suffix and the status stored in the admin database becomes
        ' 2.
        Assert.True(s1.SetCurrent())
        Assert.True(s1.isCurrent())
        Assert.True(File.Exists(m_Root.Combine("DB", "GData.MDB")))
        Assert.Equal(m_Root.Path, GBasicCS.GG7.GetGPath())
        Assert.True(File.Exists(m_Root.Combine("SQLSERVER", "LOCAL", "GAccount1.MDB")))
        Assert.Equal(2L, m_Root.Scalar("Admin/GAdmin.mdb", "SELECT Status FROM Season WHERE Code = 'S1'"))
    End Sub

    <Fact>
    Public Sub ActivateMakesTheSeasonTheWorkingData()
        Assert.True(Start())
        ' The stored 41 has to read back as 0 after the new season is activated.
        Assert.True(New GBGlobal().GB.LastTicketProducedStore(41))
        Assert.True(Created("S2").Activate())
        Assert.Equal(Path.GetFullPath(Path.Combine(m_Seasons, "S2")), Path.GetFullPath(GBasicCS.GG7.GetGPath().Replace("\", "/")))
        Dim last As Integer = -1
        Assert.True(New GBGlobal().GB.LastTicketProducedRead(last))
        Assert.Equal(0, last)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheSeasonAndAsksWhenItsFolderIsGone()
        Assert.True(Start())
        Dim ok As Boolean
        Assert.True(Created("S2").Delete(True))
        Assert.False(Directory.Exists(Path.Combine(m_Seasons, "S2")))
        Assert.Equal(0L, m_Root.Scalar("Admin/GAdmin.mdb", "SELECT COUNT(*) FROM Season WHERE Code = 'S2'"))
        Dim s3 As GSeason = NewSeason("S3")
        ' Create(False) makes no folder, so Delete cannot remove one and asks; answering No keeps
        ' the row and returns False, answering Yes removes it.
        Assert.True(s3.Create(False)) ' no folder
        Assert.Equal({"The folder of the season could not be deleted. Remove the season all the same?"}, Boxes(Function() s3.Delete(True), ok, GUISaleTests.AnswerNo))
        Assert.False(ok)
        Assert.Equal(1L, m_Root.Scalar("Admin/GAdmin.mdb", "SELECT COUNT(*) FROM Season WHERE Code = 'S3'"))
        Boxes(Function() s3.Delete(True), ok, GUISaleTests.AnswerYes)
        Assert.True(ok)
        Assert.Equal(0L, m_Root.Scalar("Admin/GAdmin.mdb", "SELECT COUNT(*) FROM Season WHERE Code = 'S3'"))
    End Sub

    <Fact>
    Public Sub MoveToCopiesTheSeasonsDataAndClearsItsFolder()
        Assert.True(Start())
        Dim other As String = m_Root.Combine("Other")
        ' MoveTo copies the season's data under the other folder and removes the DB folder from
        ' the Seasons folder.
        Assert.True(Created("S2").MoveTo(other))
        Assert.True(File.Exists(Path.Combine(other, "S2", "DB", "GData.MDB")))
        Assert.False(Directory.Exists(Path.Combine(m_Seasons, "S2", "DB")))
    End Sub

    <Fact>
    Public Sub IsAllDisconnectedClearsTheLockFilesLeft()
        Assert.True(Start())
        Dim s2 As GSeason = Created("S2")
        ' This lock file is left behind with no connection open, and IsAllDisconnected deletes it.
        Dim lock As String = Path.Combine(m_Seasons, "S2", "DB", "GData.ldb")
        File.WriteAllText(lock, "")
        Assert.True(s2.IsAllDisconnected())
        Assert.False(File.Exists(lock))
    End Sub

    <Fact>
    Public Sub ChangeTargetMovesTheDataAndTheAdminDatabaseAndOpensThemThere()
        Assert.True(Start())
        Dim target As String = m_Root.Combine("Target")
        ' The data and the admin database move to the target, and the admin connection is reopened
        ' there, as the update checked below shows.
        Assert.True(GADM.ChangeTarget(target, True))
        Assert.True(File.Exists(Path.Combine(target, "DB", "GData.MDB")))
        Assert.False(Directory.Exists(m_Root.Combine("DB")))
        Assert.Equal(target, GBasicCS.GG7.GetGCurrentPath())
        Assert.True(GADM.ExecuteQuery("UPDATE Config SET Administrator = 'moved'"))
        Assert.Equal("moved", m_Root.Scalar("Target/Admin/GAdmin.mdb", "SELECT Administrator FROM Config"))
        ' No current season: nothing moves
        Assert.True(GADM.ExecuteQuery("UPDATE Season SET Status = 3"))
        Assert.False(GADM.ChangeTarget(m_Root.Combine("Elsewhere"), True))
        Assert.Equal("La saison courante n'existe pas", GADM.Error.message.Message)
        Assert.Equal(target, GBasicCS.GG7.GetGPath())
    End Sub

    <Fact>
    Public Sub ChangeGSharedTargetPointsTheSharedDatabasesThereOnlyWhenTheyAreAll()
        Assert.True(Start())
        ' This DSN points GSale at the root's DB folder, the same way the component writes a DSN's
        ' file.
        Assert.True(GDsn.MakeDsnAccess("GSale", m_Root.Path & "\DB\GSale.MDB").Save()) ' as the code writes a DSN's file
        Dim sharedRoot As String = m_Root.Combine("Shared")
        Dim ok As Boolean = True
        Directory.CreateDirectory(Path.Combine(sharedRoot, "DB"))
        ' Without GSale.MDB in the shared DB folder, the change shows one box, returns False and
        ' keeps the shared path.
        Assert.Single(Boxes(Function() GADM.ChangeGSharedTarget(sharedRoot), ok))
        Assert.False(ok)
        Assert.Equal(m_Root.Path, GBasicCS.GG7.GetGSharedPath())
        File.Copy(m_Root.Combine("DB", "GSale.MDB"), Path.Combine(sharedRoot, "DB", "GSale.MDB"))
        ' Once the file is there, the shared path and the GSale DSN's database path both point
        ' into the shared folder.
        Assert.True(GADM.ChangeGSharedTarget(sharedRoot))
        Assert.Equal(sharedRoot, GBasicCS.GG7.GetGSharedPath())
        Dim dsn As New GDsn()
        Assert.True(dsn.Find("GSale", GBasic.GDeclaration.EDBDriverType.GDBDRIVER_Access))
        Assert.Equal(sharedRoot & "\DB\GSale.MDB", dsn.AccessDBQ)
    End Sub

    <Fact>
    Public Sub UpdateActiveSeasonPeriodGivesTheDataTheSeasonsDates()
        Assert.True(Start())
        ' The active season's start date is written into the Config table of GData.MDB.
        GADM.UpdateActiveSeasonPeriod()
        Assert.Equal(#12/1/2025#, CDate(m_Root.Scalar("DB/GData.MDB", "SELECT StartDate FROM Config")))
    End Sub
End Class
