''' <summary>A connection to an Access database file through DAO.</summary>
Public Class GMDBDAO
    Implements IDisposable

    Public ReadOnly Property Base As DAO.Database

    Public ReadOnly Property BaseType As EDBDriverType = EDBDriverType.GDBDRIVER_Access

    ''' <summary>Opens the database file; ShowError shows why it can't.</summary>
    Public Function Init(ByVal FileName As String, Optional ByVal ShowError As Boolean = False) As Boolean
        Try
            _Base = New DAO.DBEngine().OpenDatabase(FileName)
            Return True
        Catch ex As Exception
            If ShowError Then MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Return False
        End Try
    End Function

    Public Function ExecuteQuery(ByVal Sql As String) As Boolean
        Try
            Base.Execute(Sql)
            Return True
        Catch ex As Exception
            Call New GBGlobal().GB.Error.InitWithString(ex.Message, EErrorLevel.EError, "GMDBDAO", "ExecuteQuery", Sql, "", 0, "")
            Return False
        End Try
    End Function

    ''' <summary>Runs a query; Result reads its rows and Number gets how many there are.</summary>
    Public Function ExecuteQueryWithResult(ByVal Sql As String, ByRef Result As DAO.Recordset, ByRef Number As Integer) As Boolean
        Try
            Result = Base.OpenRecordset(Sql)
            Number = Result.RecordCount
            Return True
        Catch ex As Exception
            Call New GBGlobal().GB.Error.InitWithString(ex.Message, EErrorLevel.EError, "GMDBDAO", "ExecuteQueryWithResult", Sql, "", 0, "")
            Return False
        End Try
    End Function

    Public Function BeginTransaction() As Boolean
        Base.BeginTrans()
        Return True
    End Function

    ''' <summary>Keeps the transaction's changes when Result is True, undoes them otherwise.</summary>
    Public Function EndTransaction(ByRef Result As Boolean) As Boolean
        If Result Then Base.CommitTrans() Else Base.Rollback()
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Base IsNot Nothing Then Base.Close()
        _Base = Nothing
    End Sub
End Class
