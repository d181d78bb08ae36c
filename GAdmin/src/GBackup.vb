' Backs up and restores a season's data as a timestamped folder of per-module archives, and lists
' those backup folders newest first. Archive and Restore loop over each EBackupContent flag in the
' requested mask, build a fresh task object for it through GetTask, and stop at the first failure.
' Both disconnect through GADMI first and reconnect in a Finally block. Archive records the flags
' whose tasks succeeded in Manifest.ini, a copy of the season's GSeason.ini, and later reads of
' content and season code come from that file. The nested task classes share zip and unzip
' helpers, and the database tasks pick by driver type between zipping an Access file and moving a
' SQL Server .bak file.
Imports System.IO
Imports System.Reflection
Imports GBasic
Imports GBasic.GDeclaration
Imports GBasicCS
Imports GData.GDeclaration

''' <summary>
''' Each instance wraps one backup folder whose name holds its creation time as yyyyMMddHHmmss
''' followed by .GSK, the form GetNewFileName produces and GetDateFromPath parses back.
''' </summary>
Public Class GBackup

    ''' <summary>
    ''' Full path of the backup folder; the archives, the manifest and the .bak files for this
    ''' backup all sit directly inside it.
    ''' </summary>
    Private _path As String

    Public Sub New(ByVal path As String)
        _path = path
    End Sub

    ''' <summary>
    ''' Shows the folder's timestamp and the season code from the manifest; a folder whose name
    ''' doesn't parse as a timestamp falls back to the default type name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim dt As GBDate = GetDateFromPath()
        If Not dt Is Nothing Then
            Return dt.DateTimeFormatString() & " - " & GetSeasonCodeFromManifest()
        Else
            Return MyBase.ToString()
        End If
    End Function

    ''' <summary>
    ''' Runs the archive task for each flag set in contentToArchive and returns True only if none
    ''' failed. The season and drive checks and the folder creation come before anything is
    ''' disconnected, so those early returns need no reconnect.
    ''' </summary>
    Public Function Archive(ByVal companyCode As String, ByVal season As GSeason, ByVal contentToArchive As EBackupContent) As Boolean

        Dim ok As Boolean
        ' Collects only the flags whose task returned Success; a NothingDone task leaves its flag
        ' out, so the manifest lists only content that was actually written.
        Dim done As EBackupContent = 0

        If Not GMFileSeason.IsSeasonAccessible(season, True) OrElse Not GMFileSeason.IsDriveAccessible(_path, True, False) Then
            Return False
        End If
        If Not GBasicGBGlobal_definst.GB.MakeDirectory(_path) Then
            Return False
        End If

        ' Paired with ConnectAll in the Finally block, so connections come back even if a task
        ' throws.
        GADMI.DisconnectAll()
        Try

        ok = True
        ' Enum.GetValues yields the values in ascending numeric order, which fixes the order tasks
        ' run in. Flags that GetTask has no case for, such as Rental, are skipped without a log
        ' entry.
        For Each content As EBackupContent In [Enum].GetValues(GetType(EBackupContent))
            If IsContent(contentToArchive, content) Then
                Dim task As BackupTask = GetTask(content)
                If Not task Is Nothing Then
                    LogFile.LogChapter("Start backup task: " & content.ToString)
                    Select Case task.Archive(companyCode, season, _path)
                        Case TaskResultEnum.Success
                            LogFile.Log(TraceLevel.LEVEL_GINFO, "Backup task done")
                            done = done Or content

                        Case TaskResultEnum.Failure
                            LogFile.Log(TraceLevel.LEVEL_GERROR, "Backup task failed: " & GBasicGBGlobal_definst.GB.Error.ToString)
                            ok = False
                            ' Later tasks are not run once one fails; the partly written folder is
                            ' removed below.
                            Exit For

                        Case TaskResultEnum.NothingDone
                            LogFile.Log(TraceLevel.LEVEL_GWARNING, "Backup task finished. Nothing was done.")
                    End Select
                End If
            End If
        Next

        If ok Then
            LogFile.LogChapter("Create manifest")
            ' The manifest starts as a copy of the season's INI, so its Season/Code entry is what
            ' GetSeasonCodeFromManifest and the season filter in GetBackups read back.
            GBasicGBGlobal_definst.GB.CopyFile(season.GetDataPath() & "\INI\GSeason.ini", _path & "\Manifest.ini", True)
            Dim config As New GConfig(_path & "\Manifest.ini")
            ' For example, if Inventory and LocalData succeeded and Shifts returned NothingDone,
            ' Content holds just the Inventory and LocalData bits.
            config.WriteLong("IXNOREL", "Content", CLng(done))
        Else
            Try
                ' The whole backup folder goes on failure, including archives from tasks that had
                ' already finished; errors from the delete are swallowed so the False result still
                ' reaches the caller.
                Directory.Delete(_path, True)
            Catch
            End Try
        End If

        Finally
        GADMI.ConnectAll()
        End Try

        Return ok

    End Function

    ''' <summary>
    ''' Restores each flag set in contentToRestore from this folder into the season. Unlike Archive,
    ''' any result other than Success, NothingDone included, stops the loop and makes the result
    ''' False.
    ''' </summary>
    Public Function Restore(ByVal companyCode As String, ByVal season As GSeason, ByVal contentToRestore As EBackupContent) As Boolean

        If Not GMFileSeason.IsDriveAccessible(_path, False, False) Then
            Return False
        End If

        Dim dbDirectoryInfo As New DirectoryInfo(season.GetDataPath() & "\DB")
        ' Captured before any task runs, so the DB folder's hidden attribute can be set again
        ' after the update step.
        Dim dbDirectoryInfoIsHidden As Boolean = ((dbDirectoryInfo.Attributes And FileAttributes.Hidden) <> 0)

        GADMI.DisconnectAll()
        ' Database connections are dropped as well, and ConnectDB in the Finally block brings them
        ' back.
        GADMI.DisconnectDB()

        Dim ok As Boolean = True
        Try
        For Each content As EBackupContent In [Enum].GetValues(GetType(EBackupContent))
            If IsContent(contentToRestore, content) Then
                Dim task As BackupTask = GetTask(content)
                If Not task Is Nothing Then
                    LogFile.LogChapter("Start restore task: " & content.ToString)
                    Dim result As TaskResultEnum = task.Restore(companyCode, season, _path)
                    If result = TaskResultEnum.Success Then
                        LogFile.Log(TraceLevel.LEVEL_GINFO, "Restore task done")
                    Else
                        LogFile.Log(TraceLevel.LEVEL_GERROR, "Restore task failed: " & GBasicGBGlobal_definst.GB.Error.ToString)
                        ok = False
                        Exit For
                    End If
                End If
            End If
        Next

        If ok Then
            LogFile.LogChapter("Update data")
            Dim processID As Integer
            ' Two update programs run one after the other, each waited for before the next starts;
            ' they run only when every restore task succeeded.
            processID = Shell(GGBasic.GetExePath() & "\G7Version.exe -admin", AppWinStyle.NormalFocus)
            GBasicGBGlobal_definst.GB.FSystem.WaitForEndOfProcess(processID)
            processID = Shell(GGBasic.GetExePath() & "\GVersion.exe -admin", AppWinStyle.NormalFocus)
            GBasicGBGlobal_definst.GB.FSystem.WaitForEndOfProcess(processID)
            If dbDirectoryInfoIsHidden Then
                LogFile.Log(TraceLevel.LEVEL_GDEBUG, "Set DB directory hidden")
                ' Only adds Hidden; a folder that was visible before the restore is left as it is.
                dbDirectoryInfo.Attributes = dbDirectoryInfo.Attributes Or FileAttributes.Hidden
            End If
        End If

        Finally
        GADMI.ConnectAll()
        GADMI.ConnectDB()
        End Try

        Return ok

    End Function

    ''' <summary>
    ''' Deletes this backup's folder and returns whatever DeleteAllDirectory reports.
    ''' </summary>
    Public Function Delete() As Boolean
        Return GBasicGBGlobal_definst.GB.DeleteAllDirectory(_path)
    End Function

    ''' <summary>
    ''' Returns the manifest's content flags minus any the given company may not use. For example, a
    ''' manifest value with bits 2 and 4 set and an allowed mask without bit 4 gives 6 Xor 4 = 2.
    ''' </summary>
    Public Function GetBackupContent(ByVal Company As GData.GCompany) As EBackupContent
        Dim backupContent As EBackupContent = GeContentFromtManifest()
        Dim allowedBackupContent As EBackupContent = GetAllowedContent(Company)
        For Each content As EBackupContent In [Enum].GetValues(GetType(EBackupContent))
            ' Xor runs only when the flag is known to be set, so it always clears the flag and
            ' never sets one.
            If (backupContent And content) = content And Not ((allowedBackupContent And content) = content) Then
                backupContent = backupContent Xor content
            End If
        Next
        Return backupContent
    End Function

    Private Function GeContentFromtManifest() As EBackupContent
        Dim content As Integer
        Dim config As New GConfig(_path & "\Manifest.ini")
        ' 0 is passed as the default for Content, and 0 converts to an empty flag set.
        config.ReadLong("IXNOREL", "Content", 0, content)
        Return CType(content, EBackupContent)
    End Function

    Private Function GetSeasonCodeFromManifest() As String
        Dim config As New GConfig(_path & "\Manifest.ini")
        Dim code As String = ""
        ' The Season/Code key comes from the copied GSeason.ini, not from anything Archive writes
        ' itself.
        config.ReadString("Season", "Code", "", code, False)
        Return code
    End Function

    Public Shared Function GetContentLabel(ByVal content As EBackupContent) As String
        ' Looks the label up in message group 14, using the flag's numeric value as the message
        ' id.
        Return MMessage.FindMessage(14, CInt(content))
    End Function

    ''' <summary>
    ''' Builds the set of flags the company may use. Rental, Stock and DTA need both the company
    ''' right and a configured DSN whose driver is SQL Server; CRM, Invoicing and Accounting need
    ''' only the right; any other flag is always allowed.
    ''' </summary>
    Public Shared Function GetAllowedContent(ByVal Company As GData.GCompany) As EBackupContent
        Dim content As EBackupContent
        For Each c As EBackupContent In [Enum].GetValues(GetType(EBackupContent))
            Dim add As Boolean
            Select Case c
                Case EBackupContent.CRM
                    add = Company.Allow("SCustomerRelationshipManagement")
                Case EBackupContent.Rental
                    Dim dsn As GDsn = GGRentalGRentGlobal_definst.GRent.GetDSN(Company.Code.Value)
                    ' AndAlso keeps dsn.Type from being read when no DSN is configured.
                    add = Company.Allow("SRental") AndAlso Not (dsn Is Nothing) AndAlso dsn.Type = EDBDriverType.DRIVER_SQL_SERVER
                Case EBackupContent.Stock
                    Dim dsn As GDsn = GStock.GGStock.GetDatabaseConfigurator().GetDSN(Company.Code.Value)
                    add = Company.Allow("SSTK") AndAlso Not (dsn Is Nothing) AndAlso dsn.Type = EDBDriverType.DRIVER_SQL_SERVER
                Case EBackupContent.DTA
                    Dim dsn As GDsn = GDta.GGDta.GetDatabaseConfigurator().GetDSN(Company.Code.Value)
                    add = Company.Allow("SIEI") AndAlso Not (dsn Is Nothing) AndAlso dsn.Type = EDBDriverType.DRIVER_SQL_SERVER
                Case EBackupContent.Invoicing
                    add = Company.Allow("SFacturation")
                Case EBackupContent.Accounting
                    add = Company.Allow("SAccount")
                Case Else
                    add = True
            End Select
            If add Then
                content = content Or c
            End If
        Next
        Return content
    End Function

    Public Shared Function GetNewFileName() As String
        ' Fourteen timestamp digits plus ".GSK" make the 18-character name GetDateFromPath
        ' requires; two calls within the same second give the same name.
        Return Now().ToString("yyyyMMddHHmmss") & ".GSK"
    End Function

    Public Shared Function GetBackups(ByVal path As String) As List(Of GBackup)
        Return GetBackups(path, "")
    End Function

    ''' <summary>
    ''' Lists the *.GSK subfolders of path whose manifest season code equals season (all of them
    ''' when season is empty) and whose name parses as a timestamp, sorted newest first. A missing
    ''' path gives an empty list.
    ''' </summary>
    Public Shared Function GetBackups(ByVal path As String, ByVal season As String) As List(Of GBackup)
        Dim backups As New List(Of GBackup)
        If Directory.Exists(path) Then
            For Each folder As String In Directory.GetDirectories(path, "*.GSK")
                Dim backup As New GBackup(folder)
                If String.IsNullOrEmpty(season) OrElse season = backup.GetSeasonCodeFromManifest() Then
                    ' Dropping unparsable names here means the comparer never sees a Nothing date
                    ' for these entries.
                    If Not backup.GetDateFromPath() Is Nothing Then
                        backups.Add(backup)
                    End If
                End If
            Next
            backups.Sort(New Comparer())
        End If
        Return backups
    End Function

    ''' <summary>
    ''' True for the flags treated as per-season data; the others, such as AdminData, Stock or CRM,
    ''' get False.
    ''' </summary>
    Public Shared Function IsSeasonData(ByVal content As EBackupContent) As Boolean
        Select Case content
            Case EBackupContent.Inventory, EBackupContent.Shifts, EBackupContent.LocalData, EBackupContent.Invoicing, EBackupContent.Accounting
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' True when every bit of content is also set in availableContent; a content value of 0 would
    ''' match any mask.
    ''' </summary>
    Private Function IsContent(ByVal availableContent As EBackupContent, ByVal content As EBackupContent) As Boolean
        Return (availableContent And content) = content
    End Function

    ''' <summary>
    ''' Returns a new task instance on each call, so the zip component a task holds isn't shared
    ''' between runs. Flags with no case here, Rental among them, get Nothing and are skipped by
    ''' Archive and Restore.
    ''' </summary>
    Private Function GetTask(ByVal content As EBackupContent) As BackupTask
        Select Case content
            Case EBackupContent.Shifts
                Return New ShiftBackupTask()

            Case EBackupContent.Inventory
                Return New InventoryBackupTask()

            Case EBackupContent.LocalData
                Return New LocalDataBackupTask()

            Case EBackupContent.AdminData
                Return New AdminDataBackupTask()

            Case EBackupContent.Stock
                Return New StockBackupTask()

            Case EBackupContent.Accounting
                Return New AccountingBackupTask()

            Case EBackupContent.Invoicing
                Return New InvoicingBackupTask()

            Case EBackupContent.CRM
                Return New CRMBackupTask()

            Case EBackupContent.SharedSale
                Return New SharedSaleBackupTask()

            Case EBackupContent.DTA
                Return New DTABackupTask()

            Case Else
                Return Nothing
        End Select
    End Function

    Private Function GetDateFromPath() As GBDate
        Try
            If Directory.Exists(_path) Then
                Dim dirName As String = (New DirectoryInfo(_path)).Name
                ' Expects yyyyMMddHHmmss followed by four more characters (the .GSK extension),
                ' which are ignored; a name of any other length yields Nothing.
                If dirName.Length = 18 Then
                    ' Non-digit text or an out-of-range part throws, and the empty Catch turns
                    ' that into Nothing as well.
                    Return New GBDate(New DateTime(CInt(dirName.Substring(0, 4)), CInt(dirName.Substring(4, 2)), CInt(dirName.Substring(6, 2)), CInt(dirName.Substring(8, 2)), CInt(dirName.Substring(10, 2)), CInt(dirName.Substring(12, 2))))
                End If
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Orders backups newest first by negating DateTime.Compare; if either date is missing, the
    ''' pair counts as equal.
    ''' </summary>
    Private Class Comparer
        Implements IComparer(Of GBackup)

        Public Function Compare(ByVal x As GBackup, ByVal y As GBackup) As Integer Implements IComparer(Of GBackup).Compare
            Dim dt1 As GBDate = x.GetDateFromPath()
            Dim dt2 As GBDate = y.GetDateFromPath()
            If dt1 Is Nothing OrElse dt2 Is Nothing Then
                Return 0
            Else
                Return -DateTime.Compare(dt1.Value, dt2.Value)
            End If
        End Function

    End Class

    ''' <summary>
    ''' Base for the per-content tasks: Archive writes into the backup folder passed as path and
    ''' Restore reads from it, each returning Success, Failure or NothingDone as described on
    ''' TaskResultEnum.
    ''' </summary>
    Private MustInherit Class BackupTask

        Protected Sub New()
        End Sub

        Public MustOverride Function Archive(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum

        Public MustOverride Function Restore(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum

        ''' <summary>
        ''' Zips the listed file patterns into the archive at path through the caller's GZip
        ''' instance, so that instance's rename handler sees each entry. A non-zero return code is
        ''' stored in the global error, with the code as its number, and reported as Failure.
        ''' </summary>
        Protected Function ZipFiles(ByVal zip As GZip, ByVal season As GSeason, ByVal sourceFiles As String(), ByVal path As String, ByVal recurse As Boolean, ByVal relative As Boolean) As TaskResultEnum
            Dim result As Short

            LogFile.Log(TraceLevel.LEVEL_GDEBUG, String.Format("Zip data to file [{0}]", path))
            result = zip.ZIPFiles(season.Code.Value, GetSourceFilesString(sourceFiles), path, recurse, False, relative, "", "", EZipFactor.Normal, False)
            Select Case result
                Case 0
                    Return TaskResultEnum.Success
                Case Else
                    GBasicGBGlobal_definst.GB.Error.InitWithString("File compression failed", EErrorLevel.Critical, "BackupTask", "ZipFiles", "", "", CInt(result.ToString()), "")
                    Return TaskResultEnum.Failure
            End Select
        End Function

        Protected Function UnzipFiles(ByVal path As String, ByVal destination As String) As TaskResultEnum
            Dim result As Boolean
            Dim mask As String
            If Not File.Exists(path) Then
                ' A missing archive is a Failure with an error recorded, so a step that treats its
                ' archive as optional, like the CRM photo restore, checks File.Exists first.
                GADMI.Error.InitWithString("Archive not found", EErrorLevel.Critical, [GetType].Name, MethodBase.GetCurrentMethod.Name, path, "", 0, "")
                Return TaskResultEnum.Failure
            Else
                LogFile.Log(TraceLevel.LEVEL_GDEBUG, String.Format("Unzip data to [{0}]", destination))
                mask = "*.*"
                ' Extracts every entry into destination; unlike ZipFiles, a False return records
                ' no error here.
                result = GBasicGBGlobal_definst.GB.UnZIPFiles(path, destination, mask, "")
                If result Then
                    Return TaskResultEnum.Success
                Else
                    Return TaskResultEnum.Failure
                End If
            End If
        End Function

        ''' <summary>
        ''' Joins the names into one string, each quoted and preceded by a space; for names a and b
        ''' the result is  "a" "b".
        ''' </summary>
        Private Function GetSourceFilesString(ByVal list As String()) As String
            Dim str As String = ""
            For Each Filename As String In list
                str = str & " """ & Filename & """"
            Next
            Return str
        End Function

    End Class

    ''' <summary>
    ''' Archives the season's Access databases from DB and every INI file under INI into
    ''' Inventory.zip, and restores by unzipping into the season data folder.
    ''' </summary>
    Private Class InventoryBackupTask
        Inherits BackupTask

        Private WithEvents zip As New GZip

        Public Overrides Function Archive(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            Dim singlefiles As New List(Of String)
            ' Only the file name is kept and joined to the data folder root; ZipFiles is then
            ' called with recursion and relative paths turned on.
            For Each dbFile As String In SqlEngine.GetFiles(season.GetDataPath() & "\DB", "*.mdb")
                singlefiles.Add(season.GetDataPath() & "\" & New FileInfo(dbFile).Name)
            Next
            For Each iniFile As String In Directory.GetFiles(season.GetDataPath() & "\INI", "*.ini", SearchOption.AllDirectories)
                singlefiles.Add(season.GetDataPath() & "\" & New FileInfo(iniFile).Name)
            Next
            Return ZipFiles(zip, season, singlefiles.ToArray(), GetArchivePath(path), True, True)
        End Function

        Public Overrides Function Restore(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            Return UnzipFiles(GetArchivePath(path), season.GetDataPath())
        End Function

        Private Function GetArchivePath(ByVal folder As String) As String
            Return Path.Combine(folder, "Inventory.zip")
        End Function

        ''' <summary>
        ''' For source files reached through a UNC path (original name starting with //), the stored
        ''' entry name is cut to begin at INI/ or DB/, giving the relative layout that Restore
        ''' unzips into the data folder.
        ''' </summary>
        Private Sub zip_ZipRenameCallback(ByRef ItemName As String, ByRef iDate As Integer, ByRef iTime As Integer, ByRef lAttrib As Integer, ByRef OrigItemName As String, ByRef rc As Integer) Handles zip.ZipRenameCallback
            If OrigItemName.StartsWith("//") Then
                LogFile.Log(TraceLevel.LEVEL_GDEBUG, String.Format("Change UNC ItemName for [{0}]", ItemName))
                If ItemName.ToLower.EndsWith("ini") Then
                    ItemName = ItemName.Substring(ItemName.IndexOf("INI/"))
                ElseIf ItemName.ToLower.EndsWith("mdb") Then
                    ItemName = ItemName.Substring(ItemName.IndexOf("DB/"))
                End If
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Archives the company's shift databases, named companyCode-*.mdb in the season data folder or
    ''' any folder below it, into Shifts.zip.
    ''' </summary>
    Private Class ShiftBackupTask
        Inherits BackupTask

        Private WithEvents zip As New GZip

        Public Overrides Function Archive(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            Dim source As String

            If ExistShifts(companyCode, season.GetDataPath()) Then
                source = season.GetDataPath() & "\" & companyCode & "-*.mdb"
                Return ZipFiles(zip, season, New String() {source}, GetArchivePath(path), True, True)
            Else
                ' With no matching file, the Shifts flag is not recorded in the manifest.
                Return TaskResultEnum.NothingDone
            End If
        End Function

        Public Overrides Function Restore(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            Return UnzipFiles(GetArchivePath(path), season.GetDataPath())
        End Function

        ''' <summary>
        ''' Depth-first search that returns True as soon as a folder holds a matching file;
        ''' subfolders are visited only when the current folder has none.
        ''' </summary>
        Private Function ExistShifts(ByVal CompanyCode As String, ByVal path As String) As Boolean
            Dim count As Integer = Directory.GetFiles(path, CompanyCode & "-*.mdb").Length
            If count = 0 Then
                For Each dir As String In Directory.GetDirectories(path)
                    If ExistShifts(CompanyCode, dir) Then
                        Return True
                    End If
                Next
            End If
            Return count > 0
        End Function

        Private Function GetArchivePath(ByVal folder As String) As String
            Return Path.Combine(folder, "Shifts.zip")
        End Function

        ''' <summary>
        ''' UNC entries keep only the part from DB/ onward; names without DB/ are left as they are.
        ''' </summary>
        Private Sub zip_ZipRenameCallback(ByRef ItemName As String, ByRef iDate As Integer, ByRef iTime As Integer, ByRef lAttrib As Integer, ByRef OrigItemName As String, ByRef rc As Integer) Handles zip.ZipRenameCallback
            If OrigItemName.StartsWith("//") Then
                LogFile.Log(TraceLevel.LEVEL_GDEBUG, String.Format("Change UNC ItemName for [{0}]", ItemName))
                If ItemName.IndexOf("DB/") >= 0 Then
                    ItemName = ItemName.Substring(ItemName.IndexOf("DB/"))
                End If
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Archives the season's LocalINI and LocalDB subfolders of the local path into LocalData.zip;
    ''' restore unzips into the local path itself.
    ''' </summary>
    Private Class LocalDataBackupTask
        Inherits BackupTask

        Public Overrides Function Archive(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            Dim localFiles As New GCollectionString()
            ' Plain And evaluates both Exists calls; the task is skipped only when both folders
            ' are missing.
            If Not Directory.Exists(GBasicGBGlobal_definst.GB.GLocalPath() & "\LocalDB\" & season.Code.Value) And _
                    Not Directory.Exists(GBasicGBGlobal_definst.GB.GLocalPath() & "\LocalINI\" & season.Code.Value) Then
                Return TaskResultEnum.NothingDone
            Else
                localFiles.Add(GBasicGBGlobal_definst.GB.GLocalPath & "\*.*", Nothing, Nothing, Nothing)
                ' Holds two space-separated relative patterns, one per subfolder, each keyed by
                ' the season code.
                Dim localPath As String = "LocalINI\" & season.Code.Value & "\*.* LocalDB\" & season.Code.Value & "\*.*"
                LogFile.Log(TraceLevel.LEVEL_GDEBUG, String.Format("Compress local data to file [{0}]", GetArchivePath(path)))
                ' Calls the GB-level ZIPFiles instead of ZipFiles, so no rename handler is
                ' attached and a False result records no error here.
                If Not GBasicGBGlobal_definst.GB.ZIPFiles(season.Code.Value, localFiles, GetArchivePath(path), False, True, True, localPath, "", EZipFactor.Normal, False) Then
                    Return TaskResultEnum.Failure
                Else
                    Return TaskResultEnum.Success
                End If
            End If
        End Function

        Public Overrides Function Restore(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            Return UnzipFiles(GetArchivePath(path), GBasicGBGlobal_definst.GB.GLocalPath())
        End Function

        Private Function GetArchivePath(ByVal folder As String) As String
            Return Path.Combine(folder, "LocalData.zip")
        End Function

    End Class

    ''' <summary>
    ''' Archives the .ini and .mdb files from the local path, with the Admin pattern, into Admin.zip
    ''' for any season; the season code is only passed through as the first ZIPFiles argument.
    ''' </summary>
    Private Class AdminDataBackupTask
        Inherits BackupTask

        Public Overrides Function Archive(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            Dim localFiles As New GCollectionString()
            localFiles.Add(GBasicGBGlobal_definst.GB.GLocalPath & "\*.ini", Nothing, Nothing, Nothing)
            localFiles.Add(GBasicGBGlobal_definst.GB.GLocalPath & "\*.mdb", Nothing, Nothing, Nothing)
            Dim localPath As String = "Admin\*.*"
            LogFile.Log(TraceLevel.LEVEL_GDEBUG, String.Format("Compress admin data to file [{0}]", GetArchivePath(path)))
            If Not GBasicGBGlobal_definst.GB.ZIPFiles(season.Code.Value, localFiles, GetArchivePath(path), False, True, True, localPath, "", EZipFactor.Normal, False) Then
                Return TaskResultEnum.Failure
            Else
                Return TaskResultEnum.Success
            End If
        End Function

        Public Overrides Function Restore(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            Return UnzipFiles(GetArchivePath(path), GBasicGBGlobal_definst.GB.GLocalPath())
        End Function

        Private Function GetArchivePath(ByVal folder As String) As String
            Return Path.Combine(folder, "Admin.zip")
        End Function

    End Class

    ''' <summary>
    ''' Shared logic for tasks backed by one DSN. Access databases are zipped as a single file; SQL
    ''' Server databases are backed up on the server and the .bak is moved into the backup folder.
    ''' The private zip field and its handler serve only ArchiveDatabase.
    ''' </summary>
    Private MustInherit Class DatabaseBackupTask
        Inherits BackupTask

        Private WithEvents zip As New GZip

        Protected Sub New()
        End Sub

        ''' <summary>
        ''' A missing DSN is a Failure, a missing Access file or SQL database is NothingDone, and a
        ''' driver type other than Access or SQL Server drops out of the Select to a warning and
        ''' NothingDone.
        ''' </summary>
        Protected Function ArchiveDatabase(ByVal dsn As GDsn, ByVal content As EBackupContent, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            If dsn Is Nothing Then
                GADMI.Error.InitWithString("DSN not found", EErrorLevel.Critical, [GetType].Name, MethodBase.GetCurrentMethod.Name, content.ToString(), "", 0, "")
                Return TaskResultEnum.Failure
            Else
                Select Case dsn.Type
                    Case EDBDriverType.DRIVER_MS_ACCESS
                        If Not File.Exists(dsn.AccessDBQ) Then
                            LogFile.Log(TraceLevel.LEVEL_GWARNING, String.Format("Database not found [{0}]", dsn.AccessDBQ))
                            Return TaskResultEnum.NothingDone
                        Else
                            Dim files As String() = {dsn.AccessDBQ}
                            ' Recursion and relative paths are off and the rename handler below
                            ' strips folders, so the zip, named after the flag (such as
                            ' Accounting.zip), holds the bare file name.
                            Return ZipFiles(zip, season, files, GetMSAccessArchivePath(path, content), False, False)
                        End If

                    Case EDBDriverType.DRIVER_SQL_SERVER
                        Dim SQLServerBackupDirectory As String = GetSQLServerBackupDirectory(content)
                        If String.IsNullOrEmpty(SQLServerBackupDirectory) Then
                            GADMI.Error.InitWithString("SQL Server backup directory is not specified", EErrorLevel.Critical, [GetType].Name, MethodBase.GetCurrentMethod.Name, content.ToString(), "", 0, "")
                            Return TaskResultEnum.Failure
                        Else
                            Return SaveSQLServerDB(dsn, content, path, SQLServerBackupDirectory)
                        End If
                End Select
                LogFile.Log(TraceLevel.LEVEL_GWARNING, String.Format("Invalid DSN type [{0}]", dsn.Name() & " " & CStr(dsn.Type)))
                Return TaskResultEnum.NothingDone
            End If
        End Function

        ''' <summary>
        ''' Mirrors ArchiveDatabase, but an unknown driver type is a Failure here, and a missing
        ''' Access archive comes back as Failure from UnzipFiles. The Access file is extracted into
        ''' the folder that holds dsn.AccessDBQ.
        ''' </summary>
        Protected Function RestoreDatabase(ByVal dsn As GDsn, ByVal content As EBackupContent, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            If dsn Is Nothing Then
                GADMI.Error.InitWithString("DSN not found", EErrorLevel.Critical, [GetType].Name, MethodBase.GetCurrentMethod.Name, content.ToString(), "", 0, "")
                Return TaskResultEnum.Failure
            Else
                Select Case dsn.Type
                    Case EDBDriverType.DRIVER_MS_ACCESS
                        Return UnzipFiles(GetMSAccessArchivePath(path, content), New FileInfo(dsn.AccessDBQ).DirectoryName())

                    Case EDBDriverType.DRIVER_SQL_SERVER
                        Dim SQLServerBackupDirectory As String = GetSQLServerBackupDirectory(content)
                        If String.IsNullOrEmpty(SQLServerBackupDirectory) Then
                            GADMI.Error.InitWithString("SQL Server backup directory is not specified", EErrorLevel.Critical, [GetType].Name, MethodBase.GetCurrentMethod.Name, content.ToString(), "", 0, "")
                            Return TaskResultEnum.Failure
                        Else
                            Return RestoreSQLServerDB(dsn, content, path, SQLServerBackupDirectory)
                        End If

                End Select
                GADMI.Error.InitWithString("Invalid DSN type", EErrorLevel.Critical, [GetType].Name, MethodBase.GetCurrentMethod.Name, dsn.Name() & " " & CStr(dsn.Type), "", 0, "")
                Return TaskResultEnum.Failure
            End If
        End Function

        ''' <summary>
        ''' Reads the Backup section of Admin\GUIAdmin.ini under the local path: first a key named
        ''' after the flag, such as Stock, then SQLServerPath as a shared fallback. An empty result
        ''' makes both callers fail.
        ''' </summary>
        Private Function GetSQLServerBackupDirectory(ByVal content As EBackupContent) As String
            Dim config As New GConfig
            Dim backupPath As String = ""
            config.Init(GBasicGBGlobal_definst.GB.GLocalPath() & "\Admin\GUIAdmin.ini")
            If config.ReadString("Backup", content.ToString, "", backupPath, False) AndAlso Not String.IsNullOrEmpty(backupPath) Then
                Return backupPath
            Else
                config.ReadString("Backup", "SQLServerPath", "", backupPath, False)
                Return backupPath
            End If
        End Function

        ''' <summary>
        ''' The .bak is first written into the configured SQL Server backup directory, then checked
        ''' for access, then moved into dest under the same name, such as Invoicing.bak. Each exit
        ''' after a successful Connect disconnects before leaving the server steps.
        ''' </summary>
        Private Function SaveSQLServerDB(ByVal dsn As GDsn, ByVal content As EBackupContent, ByVal dest As String, ByVal SQLServerBackupDirectory As String) As TaskResultEnum
            Dim archive As New GBasicFile(GetSQLServerArchivePath(SQLServerBackupDirectory, content))
            Dim sqlServer As New GSQLServer()

            LogFile.Log(TraceLevel.LEVEL_GDEBUG, String.Format("Connect Server {0}", dsn.SQLServer))
            If Not sqlServer.Connect(dsn.SQLServer, GBasicGBGlobal_definst.GB.UserName, GBasicGBGlobal_definst.GB.Password) Then
                Return TaskResultEnum.Failure
            End If

            If Not sqlServer.IsExistDatabase(dsn.SQLDatabase) Then
                sqlServer.Disconnect()
                LogFile.Log(TraceLevel.LEVEL_GWARNING, String.Format("Database [{0}] not found", dsn.SQLDatabase))
                Return TaskResultEnum.NothingDone
            End If

            LogFile.Log(TraceLevel.LEVEL_GDEBUG, String.Format("Make backup to file [{0}]", archive.Path))
            If Not sqlServer.BackupDB(dsn.SQLDatabase, archive.Path, GetLogicalName(content)) Then
                sqlServer.Disconnect()
                Return TaskResultEnum.Failure
            End If
            sqlServer.Disconnect()

            LogFile.Log(TraceLevel.LEVEL_GDEBUG, String.Format("Test accessibility to file [{0}]", archive.Path))
            ' Checked after disconnecting and before the move, so a backup file the client can't
            ' reach fails here rather than inside Move.
            If Not archive.IsAccessible(True) Then
                Return TaskResultEnum.Failure
            End If

            LogFile.Log(TraceLevel.LEVEL_GDEBUG, String.Format("Move file to [{0}]", Path.Combine(dest, archive.GetName())))
            If Not archive.Move(Path.Combine(dest, archive.GetName())) Then
                Return TaskResultEnum.Failure
            End If

            Return TaskResultEnum.Success

        End Function

        ''' <summary>
        ''' The reverse path: the .bak in the backup folder is copied into the server's backup
        ''' directory and restored from there, with the flag name as logical name. The backup folder
        ''' keeps its own copy.
        ''' </summary>
        Private Function RestoreSQLServerDB(ByVal dsn As GDsn, ByVal content As EBackupContent, ByVal path As String, ByVal SQLServerBackupDirectory As String) As TaskResultEnum
            Dim archive As New GBasicFile(GetSQLServerArchivePath(path, content))
            Dim sqlServer As GSQLServer

            ' A missing .bak is a Failure before any server connection is made.
            If Not archive.IsAccessible(True) Then
                LogFile.Log(TraceLevel.LEVEL_GDEBUG, "No backup file found")
                Return TaskResultEnum.Failure
            End If

            sqlServer = New GSQLServer()

            LogFile.Log(TraceLevel.LEVEL_GDEBUG, String.Format("Connect Server {0}", dsn.SQLServer))
            If Not sqlServer.Connect(dsn.SQLServer, GBasicGBGlobal_definst.GB.UserName, GBasicGBGlobal_definst.GB.Password) Then
                Return TaskResultEnum.Failure
            End If

            LogFile.Log(TraceLevel.LEVEL_GDEBUG, String.Format("Move file to [{0}]", GetSQLServerArchivePath(SQLServerBackupDirectory, content)))
            ' Overwrites any earlier file of the same name in the server backup directory.
            If Not archive.Copy(GetSQLServerArchivePath(SQLServerBackupDirectory, content), True) Then
                sqlServer.Disconnect()
                Return TaskResultEnum.Failure
            End If

            LogFile.Log(TraceLevel.LEVEL_GDEBUG, String.Format("Restore SQL Server database {0}", dsn.SQLDatabase))
            If Not sqlServer.RestoreDB(dsn.SQLDatabase, GetSQLServerArchivePath(SQLServerBackupDirectory, content), GetLogicalName(content)) Then
                sqlServer.Disconnect()
                Return TaskResultEnum.Failure
            End If

            sqlServer.Disconnect()

            Return TaskResultEnum.Success

        End Function

        ''' <summary>
        ''' Both directions name the file after the flag, so archive and restore agree on Stock.bak,
        ''' CRM.bak and so on.
        ''' </summary>
        Private Function GetSQLServerArchivePath(ByVal folder As String, ByVal content As EBackupContent) As String
            Return Path.Combine(folder, content.ToString & ".bak")
        End Function

        Private Function GetMSAccessArchivePath(ByVal folder As String, ByVal content As EBackupContent) As String
            Return Path.Combine(folder, content.ToString & ".zip")
        End Function

        ''' <summary>
        ''' The logical name passed to BackupDB and RestoreDB is the flag name as well.
        ''' </summary>
        Private Function GetLogicalName(ByVal content As EBackupContent) As String
            Return content.ToString
        End Function

        ''' <summary>
        ''' Applies to every entry, not only UNC ones: the name is cut after the last slash, so
        ''' x/y/file.mdb becomes file.mdb, and a name without a slash stays whole because
        ''' LastIndexOf gives -1 and the cut starts at 0.
        ''' </summary>
        Private Sub zip_ZipRenameCallback(ByRef ItemName As String, ByRef iDate As Integer, ByRef iTime As Integer, ByRef lAttrib As Integer, ByRef OrigItemName As String, ByRef rc As Integer) Handles zip.ZipRenameCallback
            LogFile.Log(TraceLevel.LEVEL_GDEBUG, String.Format("Change UNC ItemName for [{0}]", ItemName))
            ItemName = ItemName.Substring(ItemName.LastIndexOf("/"c) + 1)
        End Sub

    End Class

    ''' <summary>
    ''' Uses the accounting module's DSN for the company; both directions go straight to the shared
    ''' database logic.
    ''' </summary>
    Private Class AccountingBackupTask
        Inherits DatabaseBackupTask

        Public Overrides Function Archive(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            Return ArchiveDatabase(GAccountGAGlobal_definst.GA.GetDSN(companyCode), EBackupContent.Accounting, season, path)
        End Function

        Public Overrides Function Restore(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            Return RestoreDatabase(GAccountGAGlobal_definst.GA.GetDSN(companyCode), EBackupContent.Accounting, season, path)
        End Function

    End Class

    ''' <summary>
    ''' Same as accounting with the invoicing module's DSN, and likewise no current-season check on
    ''' restore.
    ''' </summary>
    Private Class InvoicingBackupTask
        Inherits DatabaseBackupTask

        Public Overrides Function Archive(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            Return ArchiveDatabase(GInvoicingGIGlobal_definst.GI.GetDSN(companyCode), EBackupContent.Invoicing, season, path)
        End Function

        Public Overrides Function Restore(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            Return RestoreDatabase(GInvoicingGIGlobal_definst.GI.GetDSN(companyCode), EBackupContent.Invoicing, season, path)
        End Function

    End Class

    ''' <summary>
    ''' Archives for any season but restores only into the current one.
    ''' </summary>
    Private Class StockBackupTask
        Inherits DatabaseBackupTask

        Public Overrides Function Archive(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            Return ArchiveDatabase(GStock.GGStock.GetDatabaseConfigurator().GetDSN(companyCode), EBackupContent.Stock, season, path)
        End Function

        Public Overrides Function Restore(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            If Not season.isCurrent() Then
                GADMI.Error.InitWithString("Active season is not current", EErrorLevel.Critical, [GetType].Name, MethodBase.GetCurrentMethod.Name, season.Label.Value, "", 0, "")
                ' NothingDone still stops GBackup.Restore, which accepts only Success, and the
                ' recorded error gives the reason.
                Return TaskResultEnum.NothingDone
            Else
                Return RestoreDatabase(GStock.GGStock.GetDatabaseConfigurator().GetDSN(companyCode), EBackupContent.Stock, season, path)
            End If
        End Function

    End Class

    ''' <summary>
    ''' Applies the same current-season rule on restore as Stock.
    ''' </summary>
    Private Class DTABackupTask
        Inherits DatabaseBackupTask

        Public Overrides Function Archive(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            Return ArchiveDatabase(GDta.GGDta.GetDatabaseConfigurator().GetDSN(companyCode), EBackupContent.DTA, season, path)
        End Function

        Public Overrides Function Restore(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            If season.isCurrent Then
                Return RestoreDatabase(GDta.GGDta.GetDatabaseConfigurator().GetDSN(companyCode), EBackupContent.DTA, season, path)
            Else
                GADMI.Error.InitWithString("Active season is not current", EErrorLevel.Critical, [GetType].Name, MethodBase.GetCurrentMethod.Name, season.Label.Value, "", 0, "")
                Return TaskResultEnum.NothingDone
            End If
        End Function

    End Class

    ''' <summary>
    ''' Adds the client photo folder to the CRM database backup. The database goes through the
    ''' shared logic, and .jpg files go into Photos.zip through this class's own zip component,
    ''' whose handler differs from the base one.
    ''' </summary>
    Private Class CRMBackupTask
        Inherits DatabaseBackupTask

        Private WithEvents zip As New GZip

        Public Overrides Function Archive(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            Dim result As TaskResultEnum = ArchiveDatabase(GGCLientGGCGlobal_definst.GGC.GetDSN(companyCode), EBackupContent.CRM, season, path)

            ' A NothingDone from the database also stops the task, so the CRM flag is recorded
            ' only when the database was archived.
            If result <> TaskResultEnum.Success Then
                Return result
            End If

            ' Checked only after the database succeeded; an empty photo path fails the whole task,
            ' and in Archive that discards the entire backup.
            If String.IsNullOrEmpty(GGCLientGGCGlobal_definst.GGC.GClientPhotoPath) Then
                GADMI.Error.InitWithString("GClientPhotoPath is empty", EErrorLevel.Critical, [GetType].Name, MethodBase.GetCurrentMethod.Name, "", "", 0, "")
                Return TaskResultEnum.Failure
            End If

            ' A missing folder or no .jpg files still counts as Success with no Photos.zip
            ' written, which is why Restore checks for that file before unzipping.
            If Not Directory.Exists(GGCLientGGCGlobal_definst.GGC.GClientPhotoPath) OrElse Directory.GetFiles(GGCLientGGCGlobal_definst.GGC.GClientPhotoPath, "*.jpg").Length = 0 Then
                LogFile.Log(TraceLevel.LEVEL_GINFO, String.Format("No photo files found in [{0}]", GGCLientGGCGlobal_definst.GGC.GClientPhotoPath))
                Return TaskResultEnum.Success
            End If

            LogFile.Log(TraceLevel.LEVEL_GINFO, "Archive photo files")

            Dim files As String() = {GGCLientGGCGlobal_definst.GGC.GClientPhotoPath & "\*.jpg"}
            Return ZipFiles(zip, season, files, GetArchivePhotoPath(path), True, True)

        End Function

        Public Overrides Function Restore(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            If Not season.isCurrent Then
                GADMI.Error.InitWithString("Active season is not current", EErrorLevel.Critical, [GetType].Name, MethodBase.GetCurrentMethod.Name, season.Label.Value, "", 0, "")
                Return TaskResultEnum.NothingDone
            End If

            ' RestoreDatabase returns only Success or Failure, so getting past the next check
            ' means the database was restored.
            Dim result As TaskResultEnum = RestoreDatabase(GGCLientGGCGlobal_definst.GGC.GetDSN(companyCode), EBackupContent.CRM, season, path)

            If result = TaskResultEnum.Failure Then
                Return result
            End If

            If Not File.Exists(GetArchivePhotoPath(path)) Then
                Return TaskResultEnum.Success
            End If

            ' Photos are extracted into the photo path configured at restore time.
            Return UnzipFiles(GetArchivePhotoPath(path), GGCLientGGCGlobal_definst.GGC.GClientPhotoPath)

        End Function

        Private Function GetArchivePhotoPath(ByVal folder As String) As String
            Return Path.Combine(folder, "Photos.zip")
        End Function

        ''' <summary>
        ''' Separate handler for this class's own zip field; unlike the base handler, it strips
        ''' folders only for UNC entries.
        ''' </summary>
        Private Sub zip_ZipRenameCallback1(ByRef ItemName As String, ByRef iDate As Integer, ByRef iTime As Integer, ByRef lAttrib As Integer, ByRef OrigItemName As String, ByRef rc As Integer) Handles zip.ZipRenameCallback
            If OrigItemName.StartsWith("//") Then
                LogFile.Log(TraceLevel.LEVEL_GDEBUG, String.Format("Change UNC ItemName for [{0}]", ItemName))
                ItemName = ItemName.Substring(ItemName.LastIndexOf("/"c) + 1)
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Uses the sale module's DSN; restore is limited to the current season, as for Stock, DTA and
    ''' CRM.
    ''' </summary>
    Private Class SharedSaleBackupTask
        Inherits DatabaseBackupTask

        Public Overrides Function Archive(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            Return ArchiveDatabase(GSaleGSLGlobal_definst.GSL.GetDSN(companyCode), EBackupContent.SharedSale, season, path)
        End Function

        Public Overrides Function Restore(ByVal companyCode As String, ByVal season As GSeason, ByVal path As String) As TaskResultEnum
            If Not season.isCurrent Then
                GADMI.Error.InitWithString("Active season is not current", EErrorLevel.Critical, [GetType].Name, MethodBase.GetCurrentMethod.Name, season.Label.Value, "", 0, "")
                Return TaskResultEnum.NothingDone
            End If
            Return RestoreDatabase(GSaleGSLGlobal_definst.GSL.GetDSN(companyCode), EBackupContent.SharedSale, season, path)
        End Function

    End Class

    ''' <summary>
    ''' On archive, Success marks the flag in the manifest, NothingDone moves on without the flag,
    ''' and Failure stops the loop and deletes the backup folder; on restore, anything but Success
    ''' ends the loop as a failure.
    ''' </summary>
    Private Enum TaskResultEnum
        Success
        Failure
        NothingDone
    End Enum

End Class
