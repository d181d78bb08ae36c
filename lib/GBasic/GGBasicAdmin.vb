Imports System.IO.Compression

''' <summary>The file and folder helpers that the admin component calls.</summary>
Partial Public Class GGBasic
    ''' <summary>The folder of the temporary files, GLocalPath\TEMP.</summary>
    Public ReadOnly Property Temp As String
        Get
            Return ConcatDirectoryFile(GLocalPath, "TEMP")
        End Get
    End Property

    ''' <summary>
    ''' The exchange drive (a removable disk on Windows): the station's GBasic.INI [Station] Drive,
    ''' else the folder GLocalPath\DRIVE; it ends with a backslash.
    ''' </summary>
    Public ReadOnly Property Drive As String
        Get
            Dim folder As String = ""
            StationConfig.ReadString("Station", "Drive", ConcatDirectoryFile(GLocalPath, "DRIVE"), folder, False)
            Return If(folder.EndsWith("\"), folder, folder & "\")
        End Get
    End Property

    ''' <summary>True when the current season is the active one (GCurrentPath is GPath).</summary>
    Public ReadOnly Property IsSeasonCurrent As Boolean
        Get
            Return String.Equals(Path.GetFullPath(GPath), Path.GetFullPath(GCurrentPath), StringComparison.OrdinalIgnoreCase)
        End Get
    End Property

    ''' <summary>True for a network path (\\server\share).</summary>
    Public Function PathIsRemote(ByVal Folder As String) As Boolean
        Return Folder.StartsWith("\\") OrElse Folder.StartsWith("//")
    End Function

    ''' <summary>True when the folder exists (and, with WriteAccess, takes a new file).</summary>
    Public Function DirIsAccessible(ByVal Folder As String, Optional ByVal WriteAccess As Boolean = False) As Boolean
        If New GDirectory() With {.Root = Folder}.IsAccessible(WriteAccess) Then Return True
        [Error].InitWithString(If(Directory.Exists(Folder), "Cannot write into the folder", "Folder not found"), EErrorLevel.EError, "GGBasic", "DirIsAccessible", Folder, "", 0, "")
        Return False
    End Function

    ''' <summary>True when the file exists; ShowError says so when it does not.</summary>
    Public Function FileIsAccessible(ByVal FileName As String, Optional ByVal ShowError As Boolean = False) As Boolean
        Return New GBasicFile() With {.Path = FileName}.IsAccessible(ShowError)
    End Function

    Public Function ReplaceAllSubString(ByVal Text As String, ByVal Find As String, ByVal Replacement As String) As String
        Return Text.Replace(Find, Replacement)
    End Function

    ''' <summary>Copies the files of Source that match Pattern into Destination, with Recurse its sub-folders too.</summary>
    Public Function CopyAllDirectory(ByVal Source As String, ByVal Destination As String, Optional ByVal Pattern As String = "*.*", Optional ByVal Recurse As Boolean = True) As Boolean
        Try
            Source = SqlEngine.OnDisk(Source)
            Destination = SqlEngine.OnDisk(Destination)
            Directory.CreateDirectory(Destination)
            For Each found As String In SqlEngine.GetFiles(Source, Pattern)
                File.Copy(found, Path.Combine(Destination, Path.GetFileName(found)), True)
            Next
            If Recurse Then
                For Each folder As String In Directory.GetDirectories(Source)
                    If Not CopyAllDirectory(folder, Path.Combine(Destination, Path.GetFileName(folder)), Pattern, True) Then Return False
                Next
            End If
            Return True
        Catch ex As Exception
            [Error].InitWithString(ex.Message, EErrorLevel.EError, "GGBasic", "CopyAllDirectory", Source, "", 0, "")
            Return False
        End Try
    End Function

    ''' <summary>Copies the files of Source that match Pattern into Destination (not its sub-folders).</summary>
    Public Function CopyFilesInDirectory(ByVal Source As String, ByVal Destination As String, Optional ByVal Pattern As String = "*.*") As Boolean
        Return CopyAllDirectory(Source, Destination, Pattern, False)
    End Function

    ''' <summary>Deletes the sub-folders of a folder, and all they hold.</summary>
    Public Function DeleteDirInDirectory(ByVal Folder As String) As Boolean
        If Not Directory.Exists(Folder) Then Return True
        For Each found As String In Directory.GetDirectories(Folder)
            If Not DeleteAllDirectory(found) Then Return False
        Next
        Return True
    End Function

    ''' <summary>Compacts a database file (through DAO); False, with Error set, when it can't.</summary>
    Public Function CompactDatabase(ByVal FileName As String, Optional ByVal ShowError As Boolean = False) As Boolean
        FileName = SqlEngine.OnDisk(FileName)
        Dim work As String = FileName & ".compact"
        Try
            If File.Exists(work) Then File.Delete(work)
            Call New DAO.DBEngine().CompactDatabase(FileName, work)
            File.Copy(work, FileName, True)
            File.Delete(work)
            Return True
        Catch ex As Exception
            [Error].InitWithString(ex.Message, EErrorLevel.EError, "GGBasic", "CompactDatabase", FileName, "", 0, "")
            If ShowError Then MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Zips the files of Files (each a file or a mask) into ZipFile; see GZip.Write for Recurse,
    ''' Relative and Include. False, with Error set, when it fails.
    ''' </summary>
    Public Function ZIPFiles(ByVal Tag As String, ByVal Files As GCollectionString, ByVal ZipFile As String, ByVal Recurse As Boolean, ByVal Append As Boolean, ByVal Relative As Boolean, ByVal Include As String, ByVal Password As String, ByVal Factor As EZipFactor, ByVal ShowProgress As Boolean) As Boolean
        Try
            GZip.Write(Tag, Files, ZipFile, Recurse, Append, Relative, Include, Factor, Nothing)
            Return True
        Catch ex As Exception
            [Error].InitWithString(ex.Message, EErrorLevel.EError, "GGBasic", "ZIPFiles", ZipFile, "", 0, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Unzips the entries of ZipFile that match Mask into Destination, over the files there; Tag
    ''' gets the tag that the archive was written with.
    ''' </summary>
    Public Function UnZIPFiles(ByVal ZipFile As String, ByVal Destination As String, ByVal Mask As String, ByRef Tag As String) As Boolean
        Try
            Tag = GZip.GetTag(ZipFile)
            Using archive As ZipArchive = IO.Compression.ZipFile.OpenRead(ZipFile)
                For Each entry As ZipArchiveEntry In archive.Entries
                    If entry.Name = "" OrElse Not (entry.Name Like Mask.Replace("*.*", "*")) Then Continue For
                    Dim target As String = Path.Combine(Destination, entry.FullName.Replace("\", "/"))
                    Directory.CreateDirectory(Path.GetDirectoryName(target))
                    entry.ExtractToFile(target, True)
                Next
            End Using
            Return True
        Catch ex As Exception
            [Error].InitWithString(ex.Message, EErrorLevel.EError, "GGBasic", "UnZIPFiles", ZipFile, "", 0, "")
            Return False
        End Try
    End Function
End Class

Partial Public Class GFSystem
    ''' <summary>Waits until the process of the id (as Shell gives it) has ended.</summary>
    Public Sub WaitForEndOfProcess(ByVal ProcessId As Integer)
        Try
            Diagnostics.Process.GetProcessById(ProcessId).WaitForExit()
        Catch ex As ArgumentException
            ' Ended already.
        End Try
    End Sub

    ''' <summary>The folder of the temporary files of the system.</summary>
    Public Function GetTempDir() As String
        Return Path.GetTempPath()
    End Function

    ''' <summary>Milliseconds since the system started.</summary>
    Public Function GetTickCount() As Integer
        Return Environment.TickCount
    End Function

    Public Function GetComputerName() As String
        Return Environment.MachineName
    End Function
End Class

''' <summary>A drive (its root, as "C:\"). Here a root without a drive letter is the root of the path it starts.</summary>
Public Class GDrive
    Public Property Value As String = ""

    Private ReadOnly Property Root As String
        Get
            If Value Like "[A-Za-z]:*" Then Return Value
            Return If(Path.GetPathRoot(Value.Replace("\", "/")), Value)
        End Get
    End Property

    Public ReadOnly Property IsRemote As Boolean
        Get
            Return New GBGlobal().GB.PathIsRemote(Value)
        End Get
    End Property

    ''' <summary>True when the drive is there (and, with WriteAccess, takes a file); ShowError says why not.</summary>
    Public Function IsAccessible(Optional ByVal WriteAccess As Boolean = False, Optional ByVal AskDisk As Boolean = True, Optional ByVal ShowError As Boolean = False) As Boolean
        Dim ok As Boolean = New GDirectory() With {.Root = Root}.IsAccessible(WriteAccess)
        If Not ok AndAlso ShowError Then MsgBox("The drive " & Value & " is not accessible", MsgBoxStyle.Exclamation)
        Return ok
    End Function
End Class

''' <summary>Moves files and folders.</summary>
Public Class GFiles
    Public Function Move(ByVal Source As String, ByVal Destination As String) As Boolean
        Dim gb As GGBasic = New GBGlobal().GB
        Try
            If Directory.Exists(Source) Then
                If Not gb.CopyAllDirectory(Source, Destination) Then Return False
                Directory.Delete(Source, True)
            Else
                File.Move(Source, Destination)
            End If
            Return True
        Catch ex As Exception
            gb.Error.InitWithString(ex.Message, EErrorLevel.EError, "GFiles", "Move", Source, "", 0, "")
            Return False
        End Try
    End Function
End Class

''' <summary>A key of the registry (Mono keeps its own registry here).</summary>
Public Class GRegistry
    Public Property Hkey As HKEY_REGISTRY = HKEY_REGISTRY.HKEY_LOCAL_MACHINE
    Public Property Path As String = ""

    ''' <summary>Reads a value of the key ("" is its default value); False when there is none.</summary>
    Public Function ReadString(ByVal Name As String, ByRef Value As String) As Boolean
        Dim root As Microsoft.Win32.RegistryKey = If(Hkey = HKEY_REGISTRY.HKEY_CURRENT_USER, Microsoft.Win32.Registry.CurrentUser, Microsoft.Win32.Registry.LocalMachine)
        Using key As Microsoft.Win32.RegistryKey = root.OpenSubKey(Path)
            If key Is Nothing OrElse key.GetValue(Name) Is Nothing Then Return False
            Value = CStr(key.GetValue(Name))
            Return True
        End Using
    End Function
End Class

''' <summary>
''' The coding of the product's own script files. Their coding is the product's own, which this
''' build does not make: it refuses to encrypt or decrypt, with Error set.
''' </summary>
Public Class GCryptor
    Public Sub New(ByVal CodingType As Integer)
    End Sub

    Public Function EncryptFile(ByVal Source As String, ByVal Destination As String) As Boolean
        Return Refuse("EncryptFile", Source)
    End Function

    Public Function DecryptFile(ByVal Source As String, ByVal Destination As String) As Boolean
        Return Refuse("DecryptFile", Source)
    End Function

    Private Function Refuse(ByVal Method As String, ByVal Source As String) As Boolean
        Call New GBGlobal().GB.ErrorInitMessage("The coding of this file is not available", "GCryptor", Method, Source)
        Return False
    End Function
End Class
