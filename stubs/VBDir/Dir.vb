' Stand-in for Dir of Visual Basic's run-time library (Microsoft.VisualBasic.FileSystem.Dir), for
' the admin component that references it. Mono's Dir matches the names by their case, Windows' whatever
' their case, and the component looks for *.mdb among the databases named *.MDB here. A module of
' the global namespace comes before the imported Microsoft.VisualBasic, so the component's Dir is
' this one.

''' <summary>Dir as on Windows: the folder and the names are found whatever their case (SqlEngine.OnDisk).</summary>
Public Module VBDir
    Private m_Next As New Queue(Of String)

    ''' <summary>
    ''' The name of the first file that PathName (a folder and a name that may hold * and ?) names
    ''' or, with FileAttribute.Directory, also of a folder; "" when there is none. Dir() gives the next.
    ''' </summary>
    Public Function Dir(ByVal PathName As String, Optional ByVal Attributes As FileAttribute = FileAttribute.Normal) As String
        Dim full As String = SqlEngine.OnDisk(PathName)
        Dim folder As String = IO.Path.GetDirectoryName(full)
        Dim pattern As String = IO.Path.GetFileName(full).ToUpperInvariant()
        Dim found As New List(Of String)
        If IO.Directory.Exists(folder) Then
            found.AddRange(SqlEngine.GetFiles(folder, pattern))
            If (Attributes And FileAttribute.Directory) = FileAttribute.Directory Then found.AddRange(IO.Directory.GetDirectories(folder).Where(Function(d) IO.Path.GetFileName(d).ToUpperInvariant() Like pattern))
        End If
        m_Next = New Queue(Of String)(found.Select(Function(name) IO.Path.GetFileName(name)))
        Return Dir()
    End Function

    Public Function Dir() As String
        Return If(m_Next.Count = 0, "", m_Next.Dequeue())
    End Function
End Module
