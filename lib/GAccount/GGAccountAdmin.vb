Imports GBasic

''' <summary>What the admin component calls of the engine: its connection, DSN and SQL Server database.</summary>
Partial Public Class GGAccount
    ''' <summary>The name of the engine's DSN.</summary>
    Public ReadOnly Property DSN As String = "GAccount"

    ''' <summary>The engine its DSN is kept for (Access unless it is kept as a SQL Server one).</summary>
    Public ReadOnly Property BaseType As EDBDriverType
        Get
            Return If(New GDsn().Find(DSN, EDBDriverType.GDBDRIVER_SQLServer), EDBDriverType.GDBDRIVER_SQLServer, EDBDriverType.GDBDRIVER_Access)
        End Get
    End Property

    ''' <summary>Opens the database again (after DisconnectDB).</summary>
    Public Function ConnectDB() As Boolean
        DisconnectDB()
        DB = New GMDB()
        If DB.Init(DSN) Then Return True
        DB = Nothing
        Return False
    End Function

    Public Sub DisconnectDB()
        If DB IsNot Nothing Then DB.Dispose()
        DB = Nothing
    End Sub

    ''' <summary>The DSN of a company's database (every company is in the one database of the DSN); Nothing when it is not there.</summary>
    Public Function GetDSN(ByVal CompanyCode As String) As GDsn
        Return New GDsnDatabaseConfigurator(DSN).GetDSN(CompanyCode)
    End Function

    ''' <summary>The SQL Server database of a company: the DSN's name and the company's code.</summary>
    Public Function SQLServerDBName(ByVal CompanyCode As String) As String
        Return DSN & CompanyCode
    End Function

    ''' <summary>Writes the engine of the database, and its name, into GPath\INI\GAccount.ini [Database].</summary>
    Public Function WriteDriverTypeInConfig(ByVal DriverType As EDBDriverType, ByVal DatabaseName As String) As Boolean
        Dim gb As GGBasic = New GBGlobal().GB
        Dim config As New GConfig()
        config.Init(gb.ConcatDirectoryFile(gb.GPath, "INI\GAccount.ini"))
        Return config.WriteString("Database", "DriverType", If(DriverType = EDBDriverType.GDBDRIVER_SQLServer, "SQL", "ACCESS")) AndAlso config.WriteString("Database", DSN, DatabaseName)
    End Function
End Class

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
