''' <summary>A folder, named by Root.</summary>
Public Class GDirectory
    Public Property Root As String = ""

    ''' <summary>True when the folder exists (and, with WriteAccess, takes a new file).</summary>
    Public Function IsAccessible(Optional ByVal WriteAccess As Boolean = False) As Boolean
        If Not Directory.Exists(Root) Then Return False
        If Not WriteAccess Then Return True
        Try
            Dim probe As String = Path.Combine(Root, Path.GetRandomFileName())
            File.WriteAllText(probe, "")
            File.Delete(probe)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private m_SubDirectories As Queue(Of String)

    ''' <summary>The first sub-folder of the folder (its full path); False when there is none.</summary>
    Public Function FindFirstSubDirectory(ByRef Name As String) As Boolean
        m_SubDirectories = New Queue(Of String)(If(Directory.Exists(Root), Directory.GetDirectories(Root).OrderBy(Function(d) d), Enumerable.Empty(Of String)()))
        Return FindNextSubDirectory(Name)
    End Function

    ''' <summary>The next sub-folder of the folder (its full path); False after the last.</summary>
    Public Function FindNextSubDirectory(ByRef Name As String) As Boolean
        If m_SubDirectories Is Nothing OrElse m_SubDirectories.Count = 0 Then Return False
        Name = m_SubDirectories.Dequeue()
        Return True
    End Function

    ''' <summary>As FindFirstSubDirectory, the name of the sub-folder only.</summary>
    Public Function FindFirstSubDirectoryWithoutPath(ByRef Name As String) As Boolean
        If Not FindFirstSubDirectory(Name) Then Return False
        Name = Path.GetFileName(Name)
        Return True
    End Function

    Public Function FindNextSubDirectoryWithoutPath(ByRef Name As String) As Boolean
        If Not FindNextSubDirectory(Name) Then Return False
        Name = Path.GetFileName(Name)
        Return True
    End Function

    ''' <summary>Makes the folder and its parents.</summary>
    Public Function Create() As Boolean
        Return New GBGlobal().GB.MakeDirectory(Root)
    End Function
End Class

''' <summary>A log file in GLocalPath\LOG, written one message a line.</summary>
Public Class GLogFile
    Implements IDisposable

    Private m_FileName As String

    Public Sub Init(ByVal FileName As String)
        Dim gb As GGBasic = New GBGlobal().GB
        m_FileName = gb.ConcatDirectoryFile(gb.ConcatDirectoryFile(gb.GLocalPath, "LOG"), FileName)
    End Sub

    ''' <summary>Writes a message, after the time when WithDate, and ends the line when NewLine.</summary>
    Public Sub Log(ByVal Message As String, Optional ByVal WithDate As Boolean = True, Optional ByVal NewLine As Boolean = True)
        Directory.CreateDirectory(Path.GetDirectoryName(m_FileName))
        File.AppendAllText(m_FileName, If(WithDate, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ", "") & Message & If(NewLine, Environment.NewLine, ""))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_FileName = Nothing
    End Sub
End Class
