' Stand-in for a trait of the Windows file system that the code and its databases rely on: names
' of files and folders are matched there whatever their case. Here they are not, so a name is
' looked up part by part.
Public Module WindowsFileSystem
    ''' <summary>
    ''' The path as it stands on this machine: each part of it that stands here under another case
    ''' takes that case; the parts that are not there yet stay as given.
    ''' </summary>
    Public Function OnDisk(ByVal FileName As String) As String
        If String.IsNullOrEmpty(FileName) OrElse IO.Path.DirectorySeparatorChar = "\"c Then Return FileName
        Dim parts() As String = FileName.Replace("\"c, "/"c).Split("/"c)
        Dim found As String = parts(0)
        For i As Integer = 1 To parts.Length - 1
            Dim folder As String = If(found = "", "/", found)
            Dim part As String = parts(i)
            If part <> "" AndAlso Not IO.File.Exists(IO.Path.Combine(folder, part)) AndAlso Not IO.Directory.Exists(IO.Path.Combine(folder, part)) AndAlso IO.Directory.Exists(folder) Then
                part = If(IO.Directory.EnumerateFileSystemEntries(folder).Select(Function(entry) IO.Path.GetFileName(entry)).FirstOrDefault(Function(name) String.Equals(name, part, StringComparison.OrdinalIgnoreCase)), part)
            End If
            found = found & "/" & part
        Next
        Return found
    End Function

    ''' <summary>The files of a folder whose names match the pattern (* and ?), whatever their case.</summary>
    Public Function GetFiles(ByVal Folder As String, ByVal Pattern As String) As String()
        Return IO.Directory.GetFiles(OnDisk(Folder)).Where(Function(found) IO.Path.GetFileName(found).ToUpperInvariant() Like Pattern.Replace("*.*", "*").ToUpperInvariant()).ToArray()
    End Function
End Module
