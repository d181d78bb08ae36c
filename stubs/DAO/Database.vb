' Stand-in for DAO's Database: an open SQLite database file (SqlEngine) in the place of an MS Access
' file. Statements are written in the Access dialect; SqlEngine turns them into SQLite.

''' <summary>An open database: its tables, its recordsets, its statements and transactions.</summary>
Public Class Database
    Private ReadOnly m_Database As SqlEngine.SqlDatabase

    Friend Sub New(ByVal FileName As String)
        m_Database = New SqlEngine.SqlDatabase(FileName)
    End Sub

    ''' <summary>A table or column name, quoted for SQL.</summary>
    Friend Shared Function QuoteName(ByVal Name As String) As String
        Return """" & Name.Replace("""", """""") & """"
    End Function

    ''' <summary>Opens a recordset on the table Name, or, when no table has that name, on the query Name.</summary>
    Public Function OpenRecordset(ByVal Name As String) As Recordset
        If m_Database.Query("SELECT name FROM sqlite_master WHERE type = @p0 AND name = @p1 COLLATE NOCASE", "table", Name).Rows.Count > 0 Then
            Return New Recordset(m_Database, "SELECT * FROM " & QuoteName(Name))
        End If
        Return New Recordset(m_Database, Name)
    End Function

    ''' <summary>Runs an action query (INSERT, UPDATE, DELETE, ...).</summary>
    Public Sub Execute(ByVal Query As String)
        m_Database.Execute(Query)
    End Sub

    ''' <summary>The tables of the database, by name, without SQLite's own.</summary>
    Public ReadOnly Property TableDefs As List(Of TableDef)
        Get
            Dim result As New List(Of TableDef)
            For Each row As DataRow In m_Database.Query("SELECT name FROM sqlite_master WHERE type = @p0 AND name NOT LIKE @p1 ORDER BY name", "table", "sqlite_%").Rows
                result.Add(New TableDef(m_Database, CStr(row("name"))))
            Next
            Return result
        End Get
    End Property

    ''' <summary>How many transactions are open: they nest, as DAO's do.</summary>
    Private m_Depth As Integer

    ''' <summary>
    ''' Starts a transaction: the changes that follow are kept by CommitTrans, undone by Rollback.
    ''' One started inside another is kept or undone within it; the outermost decides.
    ''' </summary>
    Public Sub BeginTrans()
        m_Depth += 1
        m_Database.Execute("SAVEPOINT T" & m_Depth)
    End Sub

    ''' <summary>Keeps the changes made since BeginTrans.</summary>
    Public Sub CommitTrans()
        m_Database.Execute("RELEASE SAVEPOINT T" & m_Depth)
        m_Depth -= 1
    End Sub

    ''' <summary>Undoes the changes made since BeginTrans.</summary>
    Public Sub Rollback()
        m_Database.Execute("ROLLBACK TO SAVEPOINT T" & m_Depth)
        m_Database.Execute("RELEASE SAVEPOINT T" & m_Depth)
        m_Depth -= 1
    End Sub

    ''' <summary>Closes the database file.</summary>
    Public Sub Close()
        m_Database.Dispose()
    End Sub
End Class
