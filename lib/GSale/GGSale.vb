Imports GBasic

''' <summary>Hands out the one GGSale engine of the process.</summary>
Public Class GSLGlobal
    Private Shared ReadOnly m_GSL As New GGSale()

    Public ReadOnly Property GSL() As GGSale
        Get
            Return m_GSL
        End Get
    End Property
End Class

''' <summary>
''' The sale engine. It keeps two databases: the database of the cash session in use (one file per
''' session, see GSCashState.GetFileName), which holds the session and its operations, and the
''' shared sale database (DSN GSale, GPath\DB\GSale.MDB), which receives a copy of every session,
''' operation and extra information so that the admin tool and the other tills see them. A new
''' session database is a copy of the model GPath\DB\GSaleCashState.MDB. The shared database is
''' the server of the engine (IServerManager): when it can't be reached the sale goes on, and the
''' checks that need it fail until it is reconnected.
''' </summary>
Partial Public Class GGSale
    Implements IServerManager

    ''' <summary>The model of a session database.</summary>
    Friend Const ModelDsn As String = "GSaleCashState"

    Private m_Session As GMDB
    Private m_SessionDAO As DAO.Database
    Private m_Shared As GMDB
    Private m_TransactionDepth As Integer
    Private m_TransactionOK As Boolean
    Private m_SCashState As New GSCashState()

    ''' <summary>The last error of the engine.</summary>
    Public ReadOnly Property [Error] As New GError()

    ''' <summary>The DSN of the shared sale database.</summary>
    Private Const DSN As String = "GSale"

    ''' <summary>The session in use (its keys are set by the caller before it is opened or created).</summary>
    Public ReadOnly Property SCashState As GSCashState
        Get
            Return m_SCashState
        End Get
    End Property

    Friend Shared ReadOnly Property GB() As GGBasic
        Get
            Return New GBGlobal().GB
        End Get
    End Property

    ''' <summary>The one engine, for the entity classes.</summary>
    Friend Shared ReadOnly Property Engine() As GGSale
        Get
            Return New GSLGlobal().GSL
        End Get
    End Property

    ''' <summary>Records an error of the engine; always False, for the callers that return it.</summary>
    Friend Function Fail(ByVal [Class] As String, ByVal Method As String, ByVal Message As String, Optional ByVal Info As String = "") As Boolean
        [Error].InitWithString(Message, EErrorLevel.EError, [Class], Method, Info, "", 0, "")
        Return False
    End Function

    ''' <summary>Opens the shared sale database; False, with Error set, when it can't be opened.</summary>
    Public Function Init() As Boolean
        Return ConnectDB()
    End Function

    ''' <summary>Opens the shared sale database (the admin tool closes it while it moves the files).</summary>
    Public Function ConnectDB() As Boolean
        DisconnectDB()
        Dim database As New GMDB()
        If Not database.Init(DSN) Then Return Fail("GGSale", "ConnectDB", "Cannot open the shared sale database", DSN)
        m_Shared = database
        Return True
    End Function

    Public Sub DisconnectDB()
        If m_Shared IsNot Nothing Then m_Shared.Dispose()
        m_Shared = Nothing
    End Sub

    ''' <summary>The name of the server in the list of the servers of the till.</summary>
    Public ReadOnly Property Name As String Implements IServerManager.Name
        Get
            Return DSN
        End Get
    End Property

    ''' <summary>True while the shared sale database is open.</summary>
    Public Function IsConnected() As Boolean Implements IServerManager.IsConnected
        Return m_Shared IsNot Nothing
    End Function

    Public Function Reconnect() As Boolean Implements IServerManager.Reconnect
        Return ConnectDB()
    End Function

    ''' <summary>The file of the session database in use.</summary>
    Public ReadOnly Property DBPath As String
        Get
            Return m_SCashState.GetFileName()
        End Get
    End Property

    ' ---- Transactions ----

    ''' <summary>
    ''' Starts a transaction on the session database (and the shared one). Transactions nest: only
    ''' the outermost EndTransaction keeps or undoes the changes, and it undoes them when any inner
    ''' part failed.
    ''' </summary>
    Public Function BeginTransaction() As Boolean
        If m_Session Is Nothing Then Return Fail("GGSale", "BeginTransaction", "No cash session is open")
        m_TransactionDepth += 1
        If m_TransactionDepth > 1 Then Return True
        m_TransactionOK = True
        If Not m_Session.BeginTransaction() Then
            m_TransactionDepth = 0
            Return Fail("GGSale", "BeginTransaction", "Cannot start a transaction", m_SCashState.GetFileName())
        End If
        If m_Shared IsNot Nothing AndAlso Not m_Shared.BeginTransaction() Then DisconnectDB()
        Return True
    End Function

    ''' <summary>Ends a transaction: keeps its changes when Result is True, undoes them otherwise.</summary>
    Public Function EndTransaction(ByRef Result As Boolean) As Boolean
        If m_TransactionDepth = 0 OrElse m_Session Is Nothing Then Return Result
        If Not Result Then m_TransactionOK = False
        m_TransactionDepth -= 1
        If m_TransactionDepth > 0 Then Return Result
        Dim keep As Boolean = m_TransactionOK
        Dim done As Boolean = m_Session.EndTransaction(keep)
        If m_Shared IsNot Nothing AndAlso Not m_Shared.EndTransaction(keep) Then DisconnectDB()
        If keep AndAlso Not done Then Return Fail("GGSale", "EndTransaction", "Cannot save the transaction", m_SCashState.GetFileName())
        Return keep AndAlso Result
    End Function

    ''' <summary>
    ''' Runs Write in a transaction of its own when GCommit is set, inside the caller's otherwise
    ''' (a failure then undoes the caller's transaction).
    ''' </summary>
    Friend Function Write(ByVal GCommit As Boolean, ByVal Action As Func(Of Boolean)) As Boolean
        If GCommit AndAlso Not BeginTransaction() Then Return False
        Dim ok As Boolean = Action()
        If GCommit Then Return EndTransaction(ok)
        If Not ok AndAlso m_TransactionDepth > 0 Then m_TransactionOK = False
        Return ok
    End Function

    ' ---- Statements ----

    ''' <summary>Runs a query on the session database; Nothing, with Error set, when it fails.</summary>
    Friend Function Query(ByVal [Class] As String, ByVal Method As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        Dim rows As DataTable = Nothing
        If m_Session Is Nothing Then
            Fail([Class], Method, "No cash session is open", Sql)
            Return Nothing
        End If
        If m_Session.ExecuteQueryWithResultNoNbr(Sql, rows, Values) Then Return rows
        Fail([Class], Method, "Cannot read the cash session database", Sql)
        Return Nothing
    End Function

    ''' <summary>Runs a statement on the session database; False, with Error set, when it fails.</summary>
    Friend Function Execute(ByVal [Class] As String, ByVal Method As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As Boolean
        If m_Session Is Nothing Then Return Fail([Class], Method, "No cash session is open", Sql)
        If m_Session.ExecuteQuery(Sql, Values) Then Return True
        Return Fail([Class], Method, "Cannot write the cash session database", Sql)
    End Function

    ''' <summary>
    ''' Copies a change into the shared sale database. When that database can't be written it is
    ''' dropped (the sale goes on; the till shows it offline) and the change stays local.
    ''' </summary>
    Friend Sub ExecuteShared(ByVal Sql As String, ByVal ParamArray Values() As Object)
        If m_Shared Is Nothing Then Return
        If Not m_Shared.ExecuteQuery(Sql, Values) Then DisconnectDB()
    End Sub

    ''' <summary>Runs a query on the shared sale database; Nothing, with Error set, when it fails.</summary>
    Friend Function QueryShared(ByVal [Class] As String, ByVal Method As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        Dim rows As DataTable = Nothing
        If m_Shared Is Nothing Then
            Fail([Class], Method, "The shared sale database is not connected", DSN)
            Return Nothing
        End If
        If m_Shared.ExecuteQueryWithResultNoNbr(Sql, rows, Values) Then Return rows
        Fail([Class], Method, "Cannot read the shared sale database", Sql)
        DisconnectDB()
        Return Nothing
    End Function

    ''' <summary>Runs a query of the caller on the session database; Result reads its rows.</summary>
    Public Function ExecuteQueryWithResult(ByVal Sql As String, ByRef Result As DAO.Recordset, ByRef Number As Integer) As Boolean
        If m_Session Is Nothing Then Return Fail("GGSale", "ExecuteQueryWithResult", "No cash session is open", Sql)
        Try
            If m_SessionDAO Is Nothing Then m_SessionDAO = New DAO.DBEngine().OpenDatabase(m_SCashState.GetFileName())
            Result = m_SessionDAO.OpenRecordset(Sql)
            Number = Result.RecordCount
            Return True
        Catch ex As Exception
            Return Fail("GGSale", "ExecuteQueryWithResult", ex.Message, Sql)
        End Try
    End Function

    ''' <summary>The operations of the session whose InternalRef is in the list, as a recordset, in order.</summary>
    Friend Function RecordsetOfOperations(ByVal Refs As DataTable, ByRef Result As DAO.Recordset, ByRef Number As Integer) As Boolean
        Number = 0
        If Refs Is Nothing Then Return False
        Dim list As New List(Of String)
        For Each row As DataRow In Refs.Rows
            list.Add(CDbl(row(0)).ToString(Globalization.CultureInfo.InvariantCulture))
        Next
        If list.Count = 0 Then Return False
        If Not ExecuteQueryWithResult("SELECT InternalRef FROM SOperation WHERE InternalRef IN (" & String.Join(",", list) & ") ORDER BY InternalRef", Result, Number) Then Return False
        Return Number > 0
    End Function

    ''' <summary>
    ''' Opens the database of a session file (a file ending with .MDB): one under GPath\DB by its
    ''' name there, another one (a copy that the admin's analysis is given) by its full name.
    ''' </summary>
    Friend Function ConnectSession(ByVal FileName As String) As Boolean
        CloseSession()
        Dim root As String = GB.ConcatDirectoryFile(GB.GPath, "DB\")
        Dim normal As String = FileName.Replace("/", "\")
        root = root.Replace("/", "\")
        If Not normal.EndsWith(".MDB", StringComparison.OrdinalIgnoreCase) Then
            Return Fail("GGSale", "ConnectSession", "Not a cash session database", FileName)
        End If
        Dim name As String = If(normal.StartsWith(root, StringComparison.OrdinalIgnoreCase), normal.Substring(root.Length, normal.Length - root.Length - 4), FileName)
        Dim database As New GMDB()
        If Not File.Exists(FileName) OrElse Not database.Init(name) Then
            Return Fail("GGSale", "ConnectSession", "Cannot open the cash session database", FileName)
        End If
        m_Session = database
        Return True
    End Function

    ''' <summary>Closes the session database; the session's values stay in SCashState.</summary>
    Friend Sub CloseSession()
        If m_SessionDAO IsNot Nothing Then m_SessionDAO.Close()
        m_SessionDAO = Nothing
        If m_Session IsNot Nothing Then m_Session.Dispose()
        m_Session = Nothing
        m_TransactionDepth = 0
    End Sub

    Friend Sub SetSCashState(ByVal Value As GSCashState)
        m_SCashState = Value
    End Sub
End Class
