''' <summary>
''' A SQL Server (through the database engine stand-in): the server &lt;name&gt; is the folder
''' G7Path\SQLSERVER\&lt;name&gt;, each of its databases the file &lt;database&gt;.MDB there. The
''' login is not checked: no server here has users.
''' </summary>
Public Class GSQLServer
    Private m_Folder As String

    ''' <summary>The folder of a server.</summary>
    Public Shared Function ServerFolder(ByVal Server As String) As String
        Dim gb As GGBasic = New GBGlobal().GB
        Return gb.ConcatDirectoryFile(gb.ConcatDirectoryFile(gb.G7Path, "SQLSERVER"), Server)
    End Function

    ''' <summary>The servers there are.</summary>
    Public Shared Function GetAvailableServerNames() As String()
        Dim folder As String = ServerFolder("")
        If Not Directory.Exists(folder) Then Return New String() {}
        Return Directory.GetDirectories(folder).Select(Function(d) Path.GetFileName(d)).ToArray()
    End Function

    ''' <summary>The folder of the database scripts (G7Path\Script), or the script of the name there.</summary>
    Public Shared Function GetScriptPath(Optional ByVal ScriptName As String = "") As String
        Dim gb As GGBasic = New GBGlobal().GB
        Dim folder As String = gb.ConcatDirectoryFile(gb.G7Path, "Script")
        Return If(ScriptName = "", folder, gb.ConcatDirectoryFile(folder, ScriptName))
    End Function

    Private Function Fail(ByVal Method As String, ByVal Message As String, ByVal Info As String) As Boolean
        Call New GBGlobal().GB.Error.InitWithString(Message, EErrorLevel.EError, "GSQLServer", Method, Info, "", 0, "")
        Return False
    End Function

    Private Function FileOf(ByVal Database As String) As String
        Return Path.Combine(m_Folder, Database & ".MDB")
    End Function

    Public Function Connect(ByVal Server As String, ByVal User As String, ByVal Password As String) As Boolean
        m_Folder = ServerFolder(Server)
        If Directory.Exists(m_Folder) Then Return True
        m_Folder = Nothing
        Return Fail("Connect", "Cannot connect to the server", Server)
    End Function

    Public Sub Disconnect()
        m_Folder = Nothing
    End Sub

    Public Function GetDatabaseNames() As String()
        If m_Folder Is Nothing Then Return New String() {}
        Return Directory.GetFiles(m_Folder, "*.MDB").Select(Function(f) Path.GetFileNameWithoutExtension(f)).ToArray()
    End Function

    Public Function IsExistDatabase(ByVal Database As String) As Boolean
        Return m_Folder IsNot Nothing AndAlso File.Exists(FileOf(Database))
    End Function

    Public Function RenameDatabase(ByVal OldName As String, ByVal NewName As String) As Boolean
        If Not IsExistDatabase(OldName) Then Return Fail("RenameDatabase", "Database not found", OldName)
        If IsExistDatabase(NewName) Then Return Fail("RenameDatabase", "Database already exists", NewName)
        File.Move(FileOf(OldName), FileOf(NewName))
        Return True
    End Function

    Public Function DeleteDatabase(ByVal Database As String) As Boolean
        If Not IsExistDatabase(Database) Then Return Fail("DeleteDatabase", "Database not found", Database)
        File.Delete(FileOf(Database))
        Return True
    End Function

    ''' <summary>Makes an empty database and runs the script (its SQL statements), if one is named, on it.</summary>
    Public Function CreateDatabase(ByVal Database As String, ByVal Script As String, ByVal FileName As String) As Boolean
        If m_Folder Is Nothing Then Return Fail("CreateDatabase", "Not connected", Database)
        If Script <> "" AndAlso Not File.Exists(Script) Then Return Fail("CreateDatabase", "Script not found", Script)
        Try
            Using db As New SqlEngine.SqlDatabase(CreateEmpty(FileOf(Database)))
                If File.Exists(Script) Then db.Execute(File.ReadAllText(Script))
            End Using
            Return True
        Catch ex As Exception
            If File.Exists(FileOf(Database)) Then File.Delete(FileOf(Database))
            Return Fail("CreateDatabase", ex.Message, Script)
        End Try
    End Function

    Private Shared Function CreateEmpty(ByVal FileName As String) As String
        File.WriteAllBytes(FileName, New Byte() {})
        Return FileName
    End Function

    ''' <summary>Writes a copy of the database into the backup file.</summary>
    Public Function BackupDB(ByVal Database As String, ByVal BackupFile As String, ByVal LogicalName As String) As Boolean
        If Not IsExistDatabase(Database) Then Return Fail("BackupDB", "Database not found", Database)
        File.Copy(FileOf(Database), BackupFile, True)
        Return True
    End Function

    ''' <summary>Puts the database back from the backup file.</summary>
    Public Function RestoreDB(ByVal Database As String, ByVal BackupFile As String, ByVal LogicalName As String) As Boolean
        If m_Folder Is Nothing OrElse Not File.Exists(BackupFile) Then Return Fail("RestoreDB", "Backup not found", BackupFile)
        File.Copy(BackupFile, FileOf(Database), True)
        Return True
    End Function
End Class
