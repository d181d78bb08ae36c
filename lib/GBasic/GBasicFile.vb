''' <summary>One file, named by Path.</summary>
Public Class GBasicFile
    Public Sub New()
    End Sub

    Public Sub New(ByVal Path As String)
        Me.Path = Path
    End Sub

    Public Property Path As String

    ''' <summary>True when the file exists and can be opened; ShowError shows why it can't.</summary>
    Public Function IsAccessible(Optional ByVal ShowError As Boolean = False) As Boolean
        Try
            Using File.Open(Path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            End Using
            Return True
        Catch ex As Exception
            If ShowError Then MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Return False
        End Try
    End Function

    Public Function Copy(ByVal Destination As String, Optional ByVal Overwrite As Boolean = True) As Boolean
        Try
            Directory.CreateDirectory(System.IO.Path.GetDirectoryName(Destination))
            File.Copy(SqlEngine.OnDisk(Path), SqlEngine.OnDisk(Destination), Overwrite)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function Delete() As Boolean
        Try
            File.Delete(Path)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Moves the file; raises error 58 (file already exists) when Destination exists.</summary>
    Public Function Move(ByVal Destination As String) As Boolean
        If File.Exists(Destination) Then Err.Raise(58, "GBasicFile.Move", "File already exists")
        File.Move(Path, Destination)
        Path = Destination
        Return True
    End Function

    ''' <summary>The folder of the file.</summary>
    Public Function GetDirPath() As String
        Return IO.Path.GetDirectoryName(Path.Replace("\", "/"))
    End Function

    ''' <summary>Gives the file another name in its folder; Path still names the old one (free now).</summary>
    Public Function Rename(ByVal NewName As String) As Boolean
        Dim target As String = IO.Path.Combine(GetDirPath(), NewName)
        If File.Exists(target) Then Err.Raise(58, "GBasicFile.Rename", "File already exists")
        File.Move(Path, target)
        Return True
    End Function

    Public Function GetName() As String
        Return System.IO.Path.GetFileName(Path)
    End Function

    ''' <summary>The file name without its extension.</summary>
    Public Function GetPrefix() As String
        Return System.IO.Path.GetFileNameWithoutExtension(Path)
    End Function

    ''' <summary>The extension, without its dot.</summary>
    Public Function GetExtension() As String
        Return System.IO.Path.GetExtension(Path).TrimStart("."c)
    End Function

    ''' <summary>The size in bytes; 0 when the file is missing.</summary>
    Public Function GetSize() As Long
        Return If(File.Exists(Path), New FileInfo(Path).Length, 0)
    End Function
End Class
