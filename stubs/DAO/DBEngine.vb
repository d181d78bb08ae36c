' Stand-in for DAO's DBEngine, the engine of MS Access files: here each database is an SQLite file,
' reached through SqlEngine.

''' <summary>Opens and compacts database files.</summary>
Public Class DBEngine
    ''' <summary>Opens the database file Name; it must exist.</summary>
    Public Function OpenDatabase(ByVal Name As String) As Database
        Return New Database(Name)
    End Function

    ''' <summary>
    ''' Writes a compacted copy of the database SrcName to DstName, which must not exist yet: the
    ''' copy gives back the space of deleted rows (SQLite's VACUUM).
    ''' </summary>
    Public Sub CompactDatabase(ByVal SrcName As String, ByVal DstName As String)
        If IO.File.Exists(DstName) Then Throw New IO.IOException("Database already exists: " & DstName)
        IO.File.Copy(SrcName, DstName)
        Using copy As New SqlEngine.SqlDatabase(DstName)
            copy.Execute("VACUUM")
        End Using
    End Sub
End Class
