' Stand-in for the database engines the code reaches (MS Access files through DSNs, SQL Server):
' neither runs here, so each database is an SQLite file, opened through Mono.Data.Sqlite.
' Statements are written in the dialects of those engines; SqlDialect turns them into SQLite.
' Statements take their values as parameters (@p0, @p1, ... in the order given).
Imports Mono.Data.Sqlite

Public Class SqlDatabase
    Implements IDisposable

    Private ReadOnly m_Connection As SqliteConnection

    Shared Sub New()
        SqlDialect.RegisterFunctions()
    End Sub

    ''' <summary>Opens the database file; it must exist.</summary>
    Public Sub New(ByVal FileName As String)
        FileName = OnDisk(FileName)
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

    ''' <summary>
    ''' Runs a statement of the code's dialect through Action, in SQLite. The database files that
    ''' its "IN 'file'" clauses name are attached while it runs.
    ''' </summary>
    Private Function Run(Of T)(ByVal Sql As String, ByVal Values() As Object, ByVal Action As Func(Of SqliteCommand, T)) As T
        Dim files As New List(Of String)
        Dim translated As String = SqlDialect.Translate(Sql, files)
        Dim attached As Integer = 0
        Try
            For Each file As String In files.Select(AddressOf OnDisk)
                If Not IO.File.Exists(file) Then Throw New IO.FileNotFoundException("Database not found", file)
                Using command As SqliteCommand = MakeCommand("ATTACH DATABASE @p0 AS " & SqlDialect.ExternalPrefix & attached, {IO.Path.GetFullPath(file)})
                    command.ExecuteNonQuery()
                End Using
                attached += 1
            Next
            Using command As SqliteCommand = MakeCommand(translated, Values)
                Return Action(command)
            End Using
        Finally
            For i As Integer = 0 To attached - 1
                Using command As SqliteCommand = MakeCommand("DETACH DATABASE " & SqlDialect.ExternalPrefix & i, {})
                    command.ExecuteNonQuery()
                End Using
            Next
        End Try
    End Function

    ''' <summary>Runs a statement and returns the number of rows it changed.</summary>
    Public Function Execute(ByVal Sql As String, ByVal ParamArray Values() As Object) As Integer
        Return Run(Sql, Values, Function(command) command.ExecuteNonQuery())
    End Function

    ''' <summary>Runs a query and returns its rows.</summary>
    Public Function Query(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        Return Run(Sql, Values, Function(command)
                                    ' The rows are copied one by one: DataTable.Load would take a key from
                                    ' the provider and merge the rows of a GROUP BY that share it.
                                    Dim table As New DataTable()
                                    Using reader As SqliteDataReader = command.ExecuteReader()
                                        For i As Integer = 0 To reader.FieldCount - 1
                                            Dim name As String = reader.GetName(i)
                                            Do While table.Columns.Contains(name)
                                                name &= "1"
                                            Loop
                                            table.Columns.Add(name, reader.GetFieldType(i))
                                        Next
                                        Do While reader.Read()
                                            Dim row(reader.FieldCount - 1) As Object
                                            reader.GetValues(row)
                                            table.Rows.Add(row)
                                        Loop
                                    End Using
                                    Return table
                                End Function)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Connection.Dispose()
    End Sub
End Class
