Imports System.IO.Compression
Imports GBasic
Imports GAdmin
Imports GAdmin.GDeclaration

''' <summary>
''' The backup and restore jobs of the admin component (GBackup) as its host runs them
''' (examples/GAdmin: backup, restore, backups), on the active season S1 of company 1.
''' </summary>
Partial Public Class GAdminTests
    ''' <summary>
    ''' Each read joins Backups onto the test root, and every backup folder made below sits there,
    ''' so GetBackups can list them together.
    ''' </summary>
    Private ReadOnly Property m_Backups As String
        Get
            Return m_Root.Combine("Backups")
        End Get
    End Property

    ''' <summary>The host's part for a backup: the component, then the accounting, invoicing and transmission engines.</summary>
    Private Function Active() As GSeason
        ' Start must succeed first; AndAlso skips the invoicing engine when accounting fails for
        ' company 1, and the transmission engine is opened last without its result being checked.
        Assert.True(Start())
        Assert.True(GADM.InitGA(New GBString("1")) AndAlso GADM.InitGI(New GBString("1")))
        GADM.InitGT()
        Dim s1 As New GSeason()
        Assert.True(s1.FindActive())
        Return s1
    End Function

    Private Shared Function Entries(ByVal folder As String, ByVal archive As String) As String()
        ' ToArray reads every entry name before Using disposes the archive, and the names are
        ' sorted so the array checks below do not depend on the order the archive was written in.
        Using zip As ZipArchive = ZipFile.OpenRead(Path.Combine(folder, archive))
            Return zip.Entries.Select(Function(entry) entry.FullName).OrderBy(Function(name) name).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub BackupArchivesTheChosenContentsIntoADatedFolderWithItsManifest()
        Dim s1 As GSeason = Active()
        ' An empty shift file under the company's day folder and an empty till database under
        ' LocalDB/S1 give the Shifts and LocalData archives one entry each.
        Directory.CreateDirectory(m_Root.Combine("DB", "1", "20251201"))
        File.WriteAllText(m_Root.Combine("DB", "1", "20251201", "1-AA-PV-C1-1.mdb"), "")
        Directory.CreateDirectory(m_Root.Combine("LocalDB", "S1"))
        File.WriteAllText(m_Root.Combine("LocalDB", "S1", "GUISale.MDB"), "")
        Dim folder As String = Path.Combine(m_Backups, GBackup.GetNewFileName())
        ' These five contents are the ones GetAllowedContent grants when the company has no
        ' licence options, as the listing test checks.
        Dim all As EBackupContent = EBackupContent.Inventory Or EBackupContent.Shifts Or EBackupContent.LocalData Or EBackupContent.AdminData Or EBackupContent.SharedSale
        Assert.True(New GBackup(folder).Archive("1", s1, all))
        Dim manifest As String = File.ReadAllText(Path.Combine(folder, "Manifest.ini"))
        Assert.Contains("Code=S1", manifest)
        ' The manifest keeps the content as the integer of the mask, so it is compared with CInt
        ' of the same flags.
        Assert.Contains("Content=" & CInt(all), manifest)
        Assert.Contains("DB/GData.MDB", Entries(folder, "Inventory.zip"))
        Assert.Contains("INI/GSeason.ini", Entries(folder, "Inventory.zip"))
        ' Each content gets its own zip with paths kept relative to the root: DB/GData.MDB goes to
        ' Inventory.zip, while Shifts.zip holds only the file under the day folder.
        Assert.Equal({"DB/1/20251201/1-AA-PV-C1-1.mdb"}, Entries(folder, "Shifts.zip"))
        Assert.Equal({"LocalDB/S1/GUISale.MDB"}, Entries(folder, "LocalData.zip"))
        Assert.Equal({"Admin/GAdmin.ini", "Admin/GAdmin.mdb"}, Entries(folder, "Admin.zip"))
        ' The shared sale database sits at the root of its archive, without the DB folder it is
        ' read from.
        Assert.Equal({"GSale.MDB"}, Entries(folder, "SharedSale.zip"))
    End Sub

    <Fact>
    Public Sub RestorePutsTheArchivedDataBack()
        Dim backup As New GBackup(Path.Combine(m_Backups, GBackup.GetNewFileName()))
        Assert.True(backup.Archive("1", Active(), EBackupContent.Inventory Or EBackupContent.SharedSale))
        ' Both databases are damaged after the backup, the payment types deleted and a table
        ' added, so the restore has something to undo.
        m_Root.Execute("DB/GData.MDB", "DELETE FROM PaymentType")
        m_Root.Execute("DB/GSale.MDB", "CREATE TABLE Extra (x)")
        Assert.True(backup.Restore("1", Active(), EBackupContent.Inventory Or EBackupContent.SharedSale))
        Assert.Equal(2L, m_Root.Scalar("DB/GData.MDB", "SELECT COUNT(*) FROM PaymentType"))
        ' Two payment types come back and the added table is gone, so each database is put back
        ' whole rather than merged into.
        Assert.Equal(0L, m_Root.Scalar("DB/GSale.MDB", "SELECT COUNT(*) FROM sqlite_master WHERE name = 'Extra'"))
    End Sub

    <Fact>
    Public Sub BackupsAreListedNewestFirstWithTheContentTheLicenceAllows()
        ' This backup is expected first in the list, ahead of the older one of season S0 made by
        ' hand below.
        Assert.True(New GBackup(Path.Combine(m_Backups, "20260102030405.GSK")).Archive("1", Active(), EBackupContent.AdminData))
        ' An older backup of season S0 holding inventory and accounting, and a folder that is no backup
        Directory.CreateDirectory(Path.Combine(m_Backups, "20250101000000.GSK"))
        ' The hand-made manifest gives a season code and a content mask; old.GSK gets no manifest
        ' at all.
        File.WriteAllText(Path.Combine(m_Backups, "20250101000000.GSK", "Manifest.ini"), "[Season]" & vbCrLf & "Code=S0" & vbCrLf & "[IXNOREL]" & vbCrLf & "Content=33" & vbCrLf)
        Directory.CreateDirectory(Path.Combine(m_Backups, "old.GSK"))
        Dim company As New GData.GCompany()
        Assert.True(New GData.GDGlobal().GD.FindCompany(New GBString("1"), company))
        ' No licence options: accounting, invoicing, rental, CRM, DTA and stock are refused
        Assert.Equal(EBackupContent.Inventory Or EBackupContent.Shifts Or EBackupContent.LocalData Or EBackupContent.AdminData Or EBackupContent.SharedSale, GBackup.GetAllowedContent(company))
        Dim found As List(Of GBackup) = GBackup.GetBackups(m_Backups)
        Assert.Equal(2, found.Count)
        Assert.EndsWith(" - S1", found(0).ToString())
        Assert.Equal(EBackupContent.AdminData, found(0).GetBackupContent(company))
        ' GetBackupContent narrows each stored mask to what the licence allows: the newer backup
        ' keeps AdminData, and the older one, holding inventory and accounting, keeps only
        ' Inventory because accounting is refused.
        Assert.Equal(EBackupContent.Inventory, found(1).GetBackupContent(company))
        ' A season code filters the list to that season's backups, whose text ends with " - " and
        ' the code.
        Assert.EndsWith(" - S0", GBackup.GetBackups(m_Backups, "S0").Single().ToString())
    End Sub

    <Fact>
    Public Sub BackupOfAServerDatabaseGoesThroughTheServersBackupFolder()
        Dim s1 As GSeason = Active()
        Dim server As String = m_Root.Combine("SQLSERVER", "LOCAL")
        Directory.CreateDirectory(server)
        ' The server is a folder under SQLSERVER holding a copy of the shared sale database, and
        ' the saved DSN points GSale at database GSale on server LOCAL.
        File.Copy(m_Root.Combine("DB", "GSale.MDB"), Path.Combine(server, "GSale.MDB"))
        Dim dsn As New GDsn()
        dsn.InitSQLServer("GSale", "LOCAL", "GSale")
        Assert.True(dsn.Save())
        Dim folder As String = Path.Combine(m_Backups, GBackup.GetNewFileName())
        Dim backup As New GBackup(folder)
        ' With no backup directory set for that server, Archive fails and no backup folder is left
        ' behind.
        Assert.False(backup.Archive("1", s1, EBackupContent.SharedSale))
        Assert.Equal("SQL Server backup directory is not specified", GADM.Error.message.Message)
        Assert.False(Directory.Exists(folder))
        ' The SharedSale key of the [Backup] section in Admin\GUIAdmin.ini names the server's
        ' backup directory; the same GBackup then succeeds and stores SharedSale.bak in its
        ' folder.
        File.WriteAllText(m_Root.Combine("Admin", "GUIAdmin.ini"), "[Backup]" & vbCrLf & "SharedSale=" & server & vbCrLf)
        Assert.True(backup.Archive("1", s1, EBackupContent.SharedSale))
        Assert.True(File.Exists(Path.Combine(folder, "SharedSale.bak")))
        m_Root.Execute("SQLSERVER/LOCAL/GSale.MDB", "CREATE TABLE Extra (x)")
        Assert.True(backup.Restore("1", s1, EBackupContent.SharedSale))
        ' The restore goes back through the server, so the table added there after the backup is
        ' gone.
        Assert.Equal(0L, m_Root.Scalar("SQLSERVER/LOCAL/GSale.MDB", "SELECT COUNT(*) FROM sqlite_master WHERE name = 'Extra'"))
    End Sub

    <Fact>
    Public Sub BackupAndRestoreStopAtAFailedItem()
        Dim s1 As GSeason = Active()
        ' The archive cannot be written: the whole backup folder goes
        Dim folder As String = Path.Combine(m_Backups, GBackup.GetNewFileName())
        ' A directory named Inventory.zip stops that archive being written; Archive then fails on
        ' it and removes the whole backup folder, that directory included.
        Directory.CreateDirectory(Path.Combine(folder, "Inventory.zip"))
        Assert.False(New GBackup(folder).Archive("1", s1, EBackupContent.Inventory Or EBackupContent.AdminData))
        Assert.Equal("File compression failed", GADM.Error.message.Message)
        Assert.False(Directory.Exists(folder))
        Dim backup As New GBackup(folder)
        Assert.True(backup.Archive("1", s1, EBackupContent.AdminData Or EBackupContent.SharedSale))
        ' This backup holds only AdminData and SharedSale, so asking to restore Inventory fails
        ' for want of its archive.
        Assert.False(backup.Restore("1", s1, EBackupContent.Inventory))
        Assert.Equal("Archive not found", GADM.Error.message.Message)
        ' The shared sale goes back only into the current season
        Assert.False(backup.Restore("1", Created("S2"), EBackupContent.SharedSale))
        Assert.Equal("Active season is not current", GADM.Error.message.Message)
        File.Delete(m_Root.Combine("DB", "GSale.MDB"))
        Assert.False(New GBackup(Path.Combine(m_Backups, "20260102030405.GSK")).Archive("1", s1, EBackupContent.SharedSale))
        Assert.Equal("DSN not found", GADM.Error.message.Message)
    End Sub
End Class
