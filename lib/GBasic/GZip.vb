Imports System.IO.Compression

''' <summary>
''' The zip archives of the programs, through the zip library of the framework.
''' </summary>
Public Class GZip
    ''' <summary>Raised for each file put in an archive; the handler may change the entry's name.</summary>
    Public Event ZipRenameCallback(ByRef ItemName As String, ByRef iDate As Integer, ByRef iTime As Integer, ByRef lAttrib As Integer, ByRef OrigItemName As String, ByRef rc As Integer)

    ''' <summary>
    ''' Zips the files named in Files (each quoted, separated by spaces; a name may hold * and ?)
    ''' into ZipFile, with Recurse in the sub-folders too. Relative keeps each file's path under the
    ''' folder of its name, else its name only. Returns 0 when done, else an error number.
    ''' </summary>
    Public Function ZIPFiles(ByVal Tag As String, ByVal Files As String, ByVal ZipFile As String, ByVal Recurse As Boolean, ByVal Append As Boolean, ByVal Relative As Boolean, ByVal Include As String, ByVal Password As String, ByVal Factor As EZipFactor, ByVal ShowProgress As Boolean) As Short
        Dim names As New List(Of String)
        For Each part As String In Files.Split(""""c)
            If part.Trim() <> "" Then names.Add(part.Trim())
        Next
        Try
            Write(Tag, names, ZipFile, Recurse, Append, Relative, Include, Factor, Me)
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function

    Friend Sub Raise(ByRef Name As String, ByVal Original As String)
        Dim d, t, a, rc As Integer
        RaiseEvent ZipRenameCallback(Name, d, t, a, Original, rc)
    End Sub

    ''' <summary>
    ''' Writes the archive: each name is a file or a mask whose folder is the root of its entries;
    ''' Include, when given, holds masks (separated by spaces) under the root of the first name whose
    ''' files, with their sub-folders, are taken too. Names match whatever their case, as on Windows.
    ''' </summary>
    Friend Shared Sub Write(ByVal Tag As String, ByVal Names As IEnumerable(Of String), ByVal ZipFile As String, ByVal Recurse As Boolean, ByVal Append As Boolean, ByVal Relative As Boolean, ByVal Include As String, ByVal Factor As EZipFactor, ByVal Zip As GZip)
        ZipFile = SqlEngine.OnDisk(ZipFile)
        If Not Append AndAlso File.Exists(ZipFile) Then File.Delete(ZipFile)
        ' Each source: its root, its mask under the root and whether its sub-folders are searched.
        Dim sources As New List(Of Tuple(Of String, String, Boolean))
        For Each name As String In Names
            sources.Add(Tuple.Create(Path.GetDirectoryName(name.Replace("\", "/")), Path.GetFileName(name.Replace("\", "/")), Recurse))
        Next
        If sources.Count > 0 Then
            For Each mask As String In Include.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                sources.Add(Tuple.Create(sources(0).Item1, mask.Replace("\", "/"), True))
            Next
        End If
        Dim taken As New HashSet(Of String)
        Using archive As ZipArchive = IO.Compression.ZipFile.Open(ZipFile, If(File.Exists(ZipFile), ZipArchiveMode.Update, ZipArchiveMode.Create))
            For Each source As Tuple(Of String, String, Boolean) In sources
                Dim root As String = SqlEngine.OnDisk(source.Item1)
                Dim folder As String = SqlEngine.OnDisk(Path.Combine(root, Path.GetDirectoryName(source.Item2)))
                If Not Directory.Exists(folder) Then Continue For
                Dim pattern As String = Path.GetFileName(source.Item2).Replace("*.*", "*").ToUpperInvariant()
                For Each found As String In Directory.GetFiles(folder, "*", If(source.Item3, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly))
                    If Not Path.GetFileName(found).ToUpperInvariant() Like pattern OrElse Path.GetFullPath(found) = Path.GetFullPath(ZipFile) OrElse Not taken.Add(Path.GetFullPath(found)) Then Continue For
                    Dim entry As String = If(Relative, found.Substring(root.Length).TrimStart("/"c), Path.GetFileName(found)).Replace("\", "/")
                    If Zip IsNot Nothing Then Zip.Raise(entry, found.Replace("\", "/"))
                    archive.CreateEntryFromFile(found, entry, If(Factor = EZipFactor.EZF_none, CompressionLevel.NoCompression, CompressionLevel.Optimal))
                Next
            Next
        End Using
        If Tag <> "" Then SetTag(ZipFile, Tag)
    End Sub

    ''' <summary>Where the end record of an archive starts (its last 22 bytes, then its comment).</summary>
    Private Shared Function EndRecord(ByVal Bytes As Byte()) As Integer
        For i As Integer = Bytes.Length - 22 To Math.Max(0, Bytes.Length - 22 - 65535) Step -1
            If Bytes(i) = &H50 AndAlso Bytes(i + 1) = &H4B AndAlso Bytes(i + 2) = 5 AndAlso Bytes(i + 3) = 6 Then Return i
        Next
        Return -1
    End Function

    ''' <summary>The archive keeps the tag of the program that wrote it as its comment.</summary>
    Private Shared Sub SetTag(ByVal ZipFile As String, ByVal Tag As String)
        Dim bytes As Byte() = File.ReadAllBytes(ZipFile)
        Dim start As Integer = EndRecord(bytes)
        Dim comment As Byte() = Text.Encoding.Default.GetBytes(Tag)
        Dim tagged(start + 22 + comment.Length - 1) As Byte
        Array.Copy(bytes, tagged, start + 20)
        tagged(start + 20) = CByte(comment.Length And &HFF)
        tagged(start + 21) = CByte(comment.Length >> 8)
        comment.CopyTo(tagged, start + 22)
        File.WriteAllBytes(ZipFile, tagged)
    End Sub

    ''' <summary>The tag that an archive was written with ("" when none).</summary>
    Friend Shared Function GetTag(ByVal ZipFile As String) As String
        Dim bytes As Byte() = File.ReadAllBytes(ZipFile)
        Dim start As Integer = EndRecord(bytes)
        If start < 0 Then Return ""
        Return Text.Encoding.Default.GetString(bytes, start + 22, Math.Min(bytes(start + 20) Or (CInt(bytes(start + 21)) << 8), bytes.Length - start - 22))
    End Function
End Class
