' Stand-in for the database engines the code reaches (MS Access files through DSNs, SQL Server):
' neither runs here, so each database is an SQLite file, opened through Mono.Data.Sqlite.
' Statements take their values as parameters (@p0, @p1, ... in the order given).
Imports Mono.Data.Sqlite

Public Class SqlDatabase
    Implements IDisposable

    Private ReadOnly m_Connection As SqliteConnection

    ''' <summary>Opens the database file; it must exist.</summary>
    Public Sub New(ByVal FileName As String)
        If Not IO.File.Exists(FileName) Then Throw New IO.FileNotFoundException("Database not found", FileName)
        m_Connection = New SqliteConnection("Data Source=" & FileName)
        m_Connection.Open()
    End Sub

    Private Function MakeCommand(ByVal Sql As String, ByVal Values() As Object) As SqliteCommand
        Dim command As New SqliteCommand(Sql, m_Connection)
        For i As Integer = 0 To Values.Length - 1
            command.Parameters.AddWithValue("@p" & i, If(Values(i), DBNull.Value))
        Next
        Return command
    End Function

    ''' <summary>Runs a statement and returns the number of rows it changed.</summary>
    Public Function Execute(ByVal Sql As String, ByVal ParamArray Values() As Object) As Integer
        Using command As SqliteCommand = MakeCommand(Sql, Values)
            Return command.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>Runs a query and returns its rows.</summary>
    Public Function Query(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        Dim table As New DataTable()
        Using command As SqliteCommand = MakeCommand(Sql, Values)
            Using reader As SqliteDataReader = command.ExecuteReader()
                table.Load(reader)
            End Using
        End Using
        Return table
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Connection.Dispose()
    End Sub
End Class
