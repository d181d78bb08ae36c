Imports GBasic

''' <summary>A cash state taken into the accounts (table CashState).</summary>
Public Class GCashState
    Public CompanyCode As New GBString()
    Public InternalRef As New GBString()
    Public AccountingDate As New GBDate()
    Public PositionNumber As Integer
    Public Status As Integer
End Class

Partial Public Class GGAccount
    ''' <summary>Runs a query; Result reads its rows and Number gets how many there are.</summary>
    Public Function ExecuteQueryWithResult(ByVal Sql As String, ByRef Result As GMDBResultSet, ByRef Number As Integer) As Boolean
        Dim ok As Boolean = DB IsNot Nothing AndAlso DB.ExecuteQueryWithResult(Sql, Result, Number)
        If Not ok Then [Error].InitWithString("Cannot read the accounting database", EErrorLevel.EError, "GGAccount", "ExecuteQueryWithResult", Sql, "", 0, "")
        Return ok
    End Function

    ''' <summary>Reads the cash state of a company from the accounts; False when it is not there.</summary>
    Public Function FindCashState(ByVal CompanyCode As GBString, ByVal InternalRef As GBString, ByRef CashState As GCashState) As Boolean
        Dim rows As DataTable = Nothing
        If DB Is Nothing OrElse Not DB.ExecuteQueryWithResultNoNbr("SELECT AccountingDate, PositionNumber, Status FROM CashState WHERE CompanyCode = @p0 AND InternalRef = @p1", rows, CompanyCode.Value, InternalRef.Value) OrElse rows.Rows.Count <> 1 Then Return False
        CashState.CompanyCode.Value = CompanyCode.Value
        CashState.InternalRef.Value = InternalRef.Value
        CashState.AccountingDate.SQLToVB(rows.Rows(0)("AccountingDate"))
        CashState.PositionNumber = CInt(rows.Rows(0)("PositionNumber"))
        CashState.Status = CInt(rows.Rows(0)("Status"))
        Return True
    End Function

    ''' <summary>Takes away the locks that the accounting jobs left on the cash states (table AccountLock).</summary>
    Public Function UnLockAll() As Boolean
        Dim ok As Boolean = DB IsNot Nothing AndAlso DB.ExecuteQuery("DELETE FROM AccountLock")
        If Not ok Then [Error].InitWithString("Cannot unlock the accounting database", EErrorLevel.EError, "GGAccount", "UnLockAll", "", "", 0, "")
        Return ok
    End Function
End Class
