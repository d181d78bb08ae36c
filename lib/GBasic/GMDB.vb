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
            Call New GBGlobal().GB.Error.InitWithString(ex.Message, EErrorLevel.EError, "GMDB", "ExecuteQueryWithResult", Sql, "", 0, "")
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
            Call New GBGlobal().GB.Error.InitWithString(ex.Message, EErrorLevel.EError, "GMDB", "ExecuteQuery", Sql, "", 0, "")
            Return False
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If m_Database IsNot Nothing Then m_Database.Dispose()
        m_Database = Nothing
    End Sub

    ''' <summary>Writes Value into the column of the rows that Where (a WHERE clause) picks.</summary>
    Public Function UpdateBlob(ByVal Table As String, ByVal Column As String, ByVal Where As String, ByVal Value As Byte()) As Boolean
        Return ExecuteQuery("UPDATE [" & Table & "] SET [" & Column & "] = @p0 " & Where, Value)
    End Function

    ''' <summary>Inserts the rows of Rows into the table of the same columns.</summary>
    Public Function InsertDataTable(ByVal Rows As DataTable, ByVal Table As String) As Boolean
        Dim columns As String() = Rows.Columns.Cast(Of DataColumn)().Select(Function(c) "[" & c.ColumnName & "]").ToArray()
        Dim values As String() = Enumerable.Range(0, columns.Length).Select(Function(i) "@p" & i).ToArray()
        Dim sql As String = "INSERT INTO [" & Table & "] (" & String.Join(", ", columns) & ") VALUES (" & String.Join(", ", values) & ")"
        For Each row As DataRow In Rows.Rows
            If Not ExecuteQuery(sql, row.ItemArray) Then Return False
        Next
        Return True
    End Function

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

''' <summary>
''' A component that reads its rows from one database, named by its DSN at Init: the contract
''' libraries that the data engine opens on its own database.
''' </summary>
Public MustInherit Class GDBComponent
    Protected DB As GMDB

    ''' <summary>Opens the database, named by its DSN; the data engine calls it at its Init.</summary>
    Public Function Init(ByVal Dsn As String) As Boolean
        If DB IsNot Nothing Then DB.Dispose()
        DB = New GMDB()
        Return DB.Init(Dsn)
    End Function

    ''' <summary>The row of a company's code in a table; Nothing when it is not there.</summary>
    Protected Function FindCodeRow(ByVal Table As String, ByVal CompanyCode As GBString, ByVal Code As GBString) As DataRow
        Dim rows As DataTable = Nothing
        If DB Is Nothing OrElse Not DB.ExecuteQueryWithResultNoNbr("SELECT * FROM " & Table & " WHERE CompanyCode = @p0 AND Code = @p1", rows, If(CompanyCode Is Nothing, "", CompanyCode.Value), If(Code Is Nothing, "", Code.Value)) OrElse rows.Rows.Count = 0 Then Return Nothing
        Return rows.Rows(0)
    End Function
End Class
