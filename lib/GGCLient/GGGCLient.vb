Imports GBasic

''' <summary>Hands out the one GGGCLient engine of the process.</summary>
Public Class GGCGlobal
    Private Shared ReadOnly m_GGC As New GGGCLient()

    Public ReadOnly Property GGC() As GGGCLient
        Get
            Return m_GGC
        End Get
    End Property
End Class

''' <summary>
''' The client engine: the clients of the companies, their families and their cards (badge
''' history), their orders and payment orders, as the client/order/loyalty server keeps them. The
''' server is its database here: the DSN named in GPath\Ini\GGCLient.ini [Database] GGCLient
''' (GGCLient by default), an SQLite file GPath\DB\&lt;DSN&gt;.MDB. The engine is connected while
''' that database can be opened; a change of that state raises ServerStatusChanged. The engine also
''' holds what the sale till and the client windows hand each other: the client of the sale, the
''' order taken into it and the lists of orders and payment orders chosen in the order windows.
''' </summary>
Partial Public Class GGGCLient
    Implements IServerManager

    ''' <summary>The connection to the server was lost or found again.</summary>
    Public Event ServerStatusChanged()

    Friend DB As GMDB
    Private Shared ReadOnly m_Trace As New GBasicCS.GTrace("GGCLient")
    Private m_DSN As String = "GGCLient"
    Private m_PhotoPath As String = ""
    Private m_TransactionDepth As Integer
    Private m_TransactionOK As Boolean

    ''' <summary>The last error of the engine.</summary>
    Public ReadOnly Property [Error] As New GError()

    ''' <summary>The settings of the server for the company of the engine (table Config).</summary>
    Public ReadOnly Property CConfig As New GCConfig()

    ''' <summary>The company the engine works for: the one whose settings CConfig read last.</summary>
    Public ReadOnly Property CompanyCode As New GBString()

    ''' <summary>The cash desk of this computer in that company ("" when it has none).</summary>
    Public ReadOnly Property CashDeskCode As New GBString()

    ''' <summary>The client of the sale; Nothing when the sale has none.</summary>
    Public Property Client As GClient

    ''' <summary>The family chosen in the client window; Nothing when none.</summary>
    Public Property Family As GFamily

    ''' <summary>The order taken into the sale; Nothing when none.</summary>
    Public Property Order As GOrder

    ''' <summary>
    ''' The ticket codes (code and usage) of the deposits of the cards handed out in the client
    ''' window: the sale adds one deposit line for each, then empties the list.
    ''' </summary>
    Public Property collCautions As GCollectionGBString

    ''' <summary>
    ''' The ticket number of the cash desk when the client window opened, moved on by the tickets
    ''' that the window prints; the sale brings its counter in line with it afterwards.
    ''' </summary>
    Public Property NumTicketControl As Integer

    ''' <summary>The lines of the waiting orders chosen in the order list to be printed.</summary>
    Public Property EditSOOrderList As New GCollectionGSOOrder()
    ''' <summary>The lines of the printed orders chosen in the order list to be printed again.</summary>
    Public Property ReEditSOOrderList As New GCollectionGSOOrder()
    ''' <summary>The printed orders chosen in the order list to be cancelled.</summary>
    Public Property CancelOrderList As New GCollectionGOrder()
    ''' <summary>The waiting payment orders chosen in the payment list to be encashed.</summary>
    Public Property EncashPaymentOrderList As New GCollectionGPaymentOrder()
    ''' <summary>The encashed payment orders chosen in the payment list to be cancelled.</summary>
    Public Property CancelPaymentOrderList As New GCollectionGPaymentOrder()

    ''' <summary>The rights of the cashier on the client form that the order list opens.</summary>
    Public Property AllowUpd As Boolean
    Public Property AllowCreate As Boolean
    Public Property AllowUpdLoyalty As Boolean
    Public Property AllowBlock As Boolean
    Public Property AllowDelete As Boolean
    Public Property AllowClone As Boolean

    Friend Shared ReadOnly Property GB() As GGBasic
        Get
            Return New GBGlobal().GB
        End Get
    End Property

    Friend Shared ReadOnly Property GD() As GData.GGData
        Get
            Return New GData.GDGlobal().GD
        End Get
    End Property

    ''' <summary>The one engine, for the entity classes.</summary>
    Friend Shared ReadOnly Property GGC() As GGGCLient
        Get
            Return New GGCGlobal().GGC
        End Get
    End Property

    ''' <summary>The DSN of the client database.</summary>
    Public ReadOnly Property DSN As String
        Get
            Return m_DSN
        End Get
    End Property

    Private ReadOnly Property SettingsFile As String
        Get
            Return GB.ConcatDirectoryFile(GB.GPath, "INI\GGCLient.ini")
        End Get
    End Property

    ''' <summary>
    ''' The folder of the clients' photos (&lt;client code&gt;.jpg): GGCLient.ini [Photo] Path,
    ''' GPath\Photo\Client when it names none, read each time (the working data may have moved).
    ''' Setting it writes it there.
    ''' </summary>
    Public Property GClientPhotoPath As String
        Get
            Dim config As New GConfig()
            config.Init(SettingsFile)
            config.ReadString("Photo", "Path", GB.ConcatDirectoryFile(GB.GPath, "Photo\Client"), m_PhotoPath, False)
            Return m_PhotoPath
        End Get
        Set(ByVal Value As String)
            Dim config As New GConfig()
            config.Init(SettingsFile)
            config.WriteString("Photo", "Path", Value)
            m_PhotoPath = Value
        End Set
    End Property

    ''' <summary>The folder of the clients' photos, under the name the sale till gives it.</summary>
    Public ReadOnly Property PathPhoto As String
        Get
            Return GClientPhotoPath
        End Get
    End Property

    ''' <summary>
    ''' Starts the engine for an application (traced under its name) and connects it to the server:
    ''' the database named in GGCLient.ini. The engine works for the first company of the data and
    ''' this computer's cash desk in it, and reads its settings (CConfig). In query mode the till
    ''' reaches the server through its query task; both ways lead to the same database here. False,
    ''' with Error set, when the database can't be opened.
    ''' </summary>
    Public Function Init(ByVal QueryMode As Boolean, ByVal ApplicationName As String) As Boolean
        Dim config As New GConfig()
        Dim dsnName As String = ""
        config.Init(SettingsFile)
        config.ReadString("Database", "GGCLient", "GGCLient", dsnName, False)
        If dsnName <> "" Then m_DSN = dsnName
        m_PhotoPath = ""
        m_Trace.Print(GBasicCS.TraceLevel.INFORMATION, "Init by {0}{1}, database {2}", ApplicationName, If(QueryMode, " (query mode)", ""), m_DSN)
        If Not ConnectDB() Then Return False
        If CompanyCode.Value = "" Then
            SetCompany(GD.CompanyCode)
            If CompanyCode.Value <> "" Then CConfig.Find(CompanyCode)
        End If
        Return True
    End Function

    ''' <summary>Makes a company the one the engine works for, and finds this computer's cash desk in it.</summary>
    Friend Sub SetCompany(ByVal Company As GBString)
        Dim cashDesk As GData.GCashDesk = Nothing
        CompanyCode.Value = Text(Company)
        CashDeskCode.Value = ""
        If CompanyCode.Value <> "" AndAlso GD.FindMyLocalCashDesk(CompanyCode, cashDesk) Then CashDeskCode.Value = cashDesk.Code.Value
    End Sub

    ''' <summary>Opens the client database; False, with Error set, when it can't be opened.</summary>
    Private Function ConnectDB() As Boolean
        Dim wasConnected As Boolean = DB IsNot Nothing
        CloseDB()
        Dim database As New GMDB()
        If database.Init(m_DSN) Then
            DB = database
        Else
            Fail("GGGCLient", "ConnectDB", "Cannot open the client database", m_DSN)
            m_Trace.Print(GBasicCS.TraceLevel.WARNING, "Cannot open {0}", m_DSN)
        End If
        If wasConnected <> (DB IsNot Nothing) Then RaiseEvent ServerStatusChanged()
        Return DB IsNot Nothing
    End Function

    ''' <summary>Closes the client database (the admin tool closes it while it moves the files).</summary>
    Public Sub DisconnectDB()
        Dim wasConnected As Boolean = DB IsNot Nothing
        CloseDB()
        If wasConnected Then RaiseEvent ServerStatusChanged()
    End Sub

    Private Sub CloseDB()
        If DB IsNot Nothing Then DB.Dispose()
        DB = Nothing
        m_TransactionDepth = 0
    End Sub

    ''' <summary>The name of the server in the list of the servers of the till.</summary>
    Public ReadOnly Property Name As String Implements IServerManager.Name
        Get
            Return m_DSN
        End Get
    End Property

    ''' <summary>
    ''' True while the client database can be opened: its file is there and answers. When it no
    ''' longer does the engine disconnects (and raises ServerStatusChanged).
    ''' </summary>
    Public Function IsConnected() As Boolean Implements IServerManager.IsConnected
        If DB Is Nothing Then Return False
        Dim rows As DataTable = Nothing
        If Not File.Exists(GB.ConcatDirectoryFile(GB.GPath, "DB\" & m_DSN & ".MDB")) OrElse Not DB.ExecuteQueryWithResultNoNbr("SELECT COUNT(*) FROM Config", rows) Then
            [Error].InitWithString("The client database no longer answers", EErrorLevel.EError, "GGGCLient", "IsConnected", m_DSN, "", 0, "")
            m_Trace.Print(GBasicCS.TraceLevel.WARNING, "Connection to {0} lost", m_DSN)
            DisconnectDB()
        End If
        Return DB IsNot Nothing
    End Function

    Public Function Reconnect() As Boolean Implements IServerManager.Reconnect
        Return ConnectDB()
    End Function

    ' ---- Transactions ----

    ''' <summary>
    ''' Starts a transaction on the client database. Transactions nest: only the outermost
    ''' EndTransaction keeps or undoes the changes, and it undoes them when any inner part failed.
    ''' </summary>
    Public Function BeginTransaction() As Boolean
        If DB Is Nothing Then Return Fail("GGGCLient", "BeginTransaction", "The client database is not connected", m_DSN)
        m_TransactionDepth += 1
        If m_TransactionDepth > 1 Then Return True
        m_TransactionOK = True
        If DB.BeginTransaction() Then Return True
        m_TransactionDepth = 0
        Return Fail("GGGCLient", "BeginTransaction", "Cannot start a transaction", m_DSN)
    End Function

    ''' <summary>Ends a transaction: keeps its changes when Result is True, undoes them otherwise.</summary>
    Public Function EndTransaction(ByRef Result As Boolean) As Boolean
        If m_TransactionDepth = 0 OrElse DB Is Nothing Then Return Result
        If Not Result Then m_TransactionOK = False
        m_TransactionDepth -= 1
        If m_TransactionDepth > 0 Then Return Result
        Dim keep As Boolean = m_TransactionOK
        If Not DB.EndTransaction(keep) AndAlso keep Then Return Fail("GGGCLient", "EndTransaction", "Cannot save the transaction", m_DSN)
        Return keep AndAlso Result
    End Function

    ''' <summary>
    ''' Runs Action in a transaction of its own when GCommit is set, inside the caller's otherwise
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

    ''' <summary>
    ''' Records an error of the engine, also as the last error of GB, which the callers of the
    ''' entities' writes show; always False, for the callers that return it.
    ''' </summary>
    Friend Function Fail(ByVal [Class] As String, ByVal Method As String, ByVal Message As String, Optional ByVal Info As String = "") As Boolean
        [Error].InitWithString(Message, EErrorLevel.EError, [Class], Method, Info, "", 0, "")
        GB.Error.InitWithString(Message, EErrorLevel.EError, [Class], Method, Info, "", 0, "")
        Return False
    End Function

    ''' <summary>Runs a query whose values are @p0, @p1, ...; Nothing, with Error set, when it fails.</summary>
    Friend Function Query(ByVal [Class] As String, ByVal Method As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        Dim rows As DataTable = Nothing
        If DB Is Nothing Then
            Fail([Class], Method, "The client database is not connected", m_DSN)
            Return Nothing
        End If
        If DB.ExecuteQueryWithResultNoNbr(Sql, rows, Values) Then Return rows
        Fail([Class], Method, "Cannot read the client database", Sql)
        Return Nothing
    End Function

    ''' <summary>
    ''' The first row of a query; Nothing when there is none, with Error telling that What (for
    ''' example "Client 42") was not found.
    ''' </summary>
    Friend Function FindRow(ByVal [Class] As String, ByVal Method As String, ByVal What As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As DataRow
        Dim rows As DataTable = Query([Class], Method, Sql, Values)
        If rows Is Nothing Then Return Nothing
        If rows.Rows.Count = 0 Then
            Fail([Class], Method, What & " not found", What)
            Return Nothing
        End If
        Return rows.Rows(0)
    End Function

    ''' <summary>Runs a statement whose values are @p0, @p1, ...; False, with Error set, when it fails.</summary>
    Friend Function Execute(ByVal [Class] As String, ByVal Method As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As Boolean
        If DB Is Nothing Then Return Fail([Class], Method, "The client database is not connected", m_DSN)
        If DB.ExecuteQuery(Sql, Values) Then Return True
        Return Fail([Class], Method, "Cannot write the client database", Sql)
    End Function

    ''' <summary>A date as the database keeps it, for a query parameter; Nothing for the null date.</summary>
    Friend Shared Function DateParameter(ByVal Value As GBDate) As Object
        If Value Is Nothing OrElse Value.DateIsNull Then Return Nothing
        Return Value.Value.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The text of a GBString that may be Nothing.</summary>
    Friend Shared Function Text(ByVal Value As GBString) As String
        Return If(Value Is Nothing, "", If(Value.Value, ""))
    End Function

End Class
