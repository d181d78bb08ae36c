''' <summary>
''' A connection to one database, named by its DSN (see GDsn).
''' </summary>
Public Class GMDB
    Implements IDisposable

    Private m_Database As SqlEngine.SqlDatabase

    Public Function Init(ByVal Dsn As String) As Boolean
        Try
            m_Database = New SqlEngine.SqlDatabase(GDsn.FileOf(Dsn))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Runs a query whose values are given as @p0, @p1, ...; Result gets its rows.</summary>
    Public Function ExecuteQueryWithResultNoNbr(ByVal Sql As String, ByRef Result As DataTable, ByVal ParamArray Values() As Object) As Boolean
        Try
            Result = m_Database.Query(Sql, Values)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Runs a query; Result reads its rows.</summary>
    Public Function ExecuteQueryWithResultNoNbr(ByVal Sql As String, ByRef Result As GMDBResultSet) As Boolean
        Dim rows As DataTable = Nothing
        If Not ExecuteQueryWithResultNoNbr(Sql, rows) Then Return False
        Result = New GMDBResultSet(rows)
        Return True
    End Function

    ''' <summary>Runs a query; Result reads its rows and Number gets how many there are.</summary>
    Public Function ExecuteQueryWithResult(ByVal Sql As String, ByRef Result As GMDBResultSet, ByRef Number As Integer) As Boolean
        Dim rows As DataTable = Nothing
        If Not ExecuteQueryWithResultNoNbr(Sql, rows) Then Return False
        Result = New GMDBResultSet(rows)
        Number = rows.Rows.Count
        Return True
    End Function

    ''' <summary>Runs a statement whose values are given as @p0, @p1, ...</summary>
    Public Function ExecuteQuery(ByVal Sql As String, ByVal ParamArray Values() As Object) As Boolean
        Try
            m_Database.Execute(Sql, Values)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If m_Database IsNot Nothing Then m_Database.Dispose()
        m_Database = Nothing
    End Sub

    ''' <summary>The engine the database runs on, which decides how values are written in SQL.</summary>
    Public ReadOnly Property BaseType As EDBDriverType = EDBDriverType.GDBDRIVER_Access

    Public Function BeginTransaction() As Boolean
        Return ExecuteQuery("BEGIN TRANSACTION")
    End Function

    ''' <summary>Keeps the transaction's changes when Result is True, undoes them otherwise.</summary>
    Public Function EndTransaction(ByRef Result As Boolean) As Boolean
        Return ExecuteQuery(If(Result, "COMMIT TRANSACTION", "ROLLBACK TRANSACTION"))
    End Function
End Class
