Imports GBasic

''' <summary>
''' The stock engine: the link to the stock server, which keeps the stocks of articles, the
''' articles that each ticket takes out of a stock, the stocks each point of sale takes them from
''' and the flows in and out of the stocks. The server is its database (DSN GStock, the SQLite file
''' GPath\DB\GStock.MDB unless the DSN names another); the link is up while that database is open
''' and its file is there. The engine is one for the process: its members are shared.
''' </summary>
Public Class GGStock
    Private Const Dsn As String = "GStock"

    Private Shared m_DB As GMDB
    Private Shared ReadOnly m_ServerManager As New GStockServerManager()

    ''' <summary>The last error of the engine.</summary>
    Public Shared ReadOnly Property [Error] As New GError()

    Friend Shared ReadOnly Property GB() As GGBasic
        Get
            Return New GBGlobal().GB
        End Get
    End Property

    ''' <summary>The settings of the stock databases: their DSN (GetDSN).</summary>
    Public Shared Function GetDatabaseConfigurator() As GDatabaseConfigurator
        Return New GDatabaseConfigurator(Dsn)
    End Function

    ''' <summary>Opens the link to the stock server; False, with Error set, when it can't.</summary>
    Public Shared Function Init() As Boolean
        If m_DB IsNot Nothing Then m_DB.Dispose()
        m_DB = New GMDB()
        If m_DB.Init(Dsn) AndAlso IsConnected() Then Return True
        m_DB = Nothing
        [Error].InitWithString("Cannot reach the stock server", EErrorLevel.EError, "GGStock", "Init", Dsn, "", 0, "")
        Return False
    End Function

    ''' <summary>True while the stock database is open and its file is there.</summary>
    Friend Shared Function IsConnected() As Boolean
        Return m_DB IsNot Nothing AndAlso File.Exists(GDsn.FileOf(Dsn))
    End Function

    ''' <summary>The stock server as the sale screen lists it among its servers.</summary>
    Public Shared Function GetServerManager() As IServerManager
        Return m_ServerManager
    End Function

    ''' <summary>
    ''' The stocks an owner (company, point of sale, cash desk, cashier) sells from. For each ticket
    ''' that takes articles out of a stock, Stocks gets the stock the owner prefers for its article
    ''' and ArticleTickets how many articles a ticket takes, both under the key ticket code followed
    ''' by its minimum unit. A preference names the owner's point of sale, cash desk or cashier, or
    ''' leaves them empty for any; the one naming the cashier wins over the one naming the cash
    ''' desk, which wins over the one naming the point of sale. A ticket whose article has no stock
    ''' for the owner is left out.
    ''' </summary>
    Public Shared Function GetPreferedStockList(ByVal Owner As GOwner, ByRef ArticleTickets As GGenericCollection(Of GArticleTicket), ByRef Stocks As GCollectionGStock) As Boolean
        ArticleTickets = New GGenericCollection(Of GArticleTicket)
        Stocks = New GCollectionGStock()
        Dim links As DataTable = Query("GetPreferedStockList", "SELECT * FROM ArticleTicket WHERE CompanyCode = @p0 ORDER BY Ticket_Code, Ticket_MinUnit", Owner.CompanyCode.Value)
        If links Is Nothing Then Return False
        For Each link As DataRow In links.Rows
            Dim articleTicket As New GArticleTicket()
            articleTicket.Load(link)
            Dim key As String = articleTicket.TicketCode & articleTicket.TicketMinUnit
            If Stocks.ExistItem(key) Then Continue For
            Dim stock As GStock = Nothing
            If Not FindPreferedStock(Owner, articleTicket, stock) Then Return False
            If stock Is Nothing Then Continue For
            ArticleTickets.Add(articleTicket, key)
            Stocks.Add(stock, key)
        Next
        Return True
    End Function

    ''' <summary>The stock of the ticket's article that the owner prefers; Stock stays Nothing when there is none.</summary>
    Private Shared Function FindPreferedStock(ByVal Owner As GOwner, ByVal ArticleTicket As GArticleTicket, ByRef Stock As GStock) As Boolean
        Dim rows As DataTable = Query("FindPreferedStock",
            "SELECT P.Stock_CompanyCode AS CompanyCode, P.Stock_Code AS Code, P.CashDeskModel_Code, P.CashDesk_Code, P.User_Code FROM Stock AS S, PreferedStock AS P" &
            " WHERE S.CompanyCode = P.Stock_CompanyCode AND S.Code = P.Stock_Code AND S.Article_CompanyCode = @p0 AND S.Article_Code = @p1" &
            " AND P.CompanyCode = @p2" &
            " AND (P.CashDeskModel_Code = '' OR (P.CashDeskModel_CompanyCode = @p3 AND P.CashDeskModel_Code = @p4))" &
            " AND (P.CashDesk_Code = '' OR (P.CashDesk_CompanyCode = @p5 AND P.CashDesk_Code = @p6))" &
            " AND (P.User_Code = '' OR P.User_Code = @p7)",
            ArticleTicket.CompanyCode, ArticleTicket.ArticleCode, Owner.CompanyCode.Value, Owner.CashDeskModelCompanyCode.Value, Owner.CashDeskModelCode.Value,
            Owner.CashDeskCompanyCode.Value, Owner.CashDeskCode.Value, Owner.UserCode.Value)
        If rows Is Nothing Then Return False
        Dim best As DataRow = rows.Rows.Cast(Of DataRow)().OrderByDescending(Function(r) Specificity(r)).FirstOrDefault()
        If best IsNot Nothing Then
            Stock = New GStock()
            Stock.Load(best)
        End If
        Return True
    End Function

    ''' <summary>How closely a preference names its owner: cashier 4, cash desk 2, point of sale 1.</summary>
    Private Shared Function Specificity(ByVal Preference As DataRow) As Integer
        Dim named = Function(column As String) GBString.ConvertFromSQL(Preference(column)) <> ""
        Return If(named("User_Code"), 4, 0) + If(named("CashDesk_Code"), 2, 0) + If(named("CashDeskModel_Code"), 1, 0)
    End Function

    ''' <summary>Starts a transaction on the stock server: the flows written until EndTransaction are kept or undone together.</summary>
    Public Shared Function BeginTransaction() As Boolean
        Return m_DB IsNot Nothing AndAlso m_DB.BeginTransaction()
    End Function

    ''' <summary>Keeps the transaction's flows when Result is True, undoes them otherwise.</summary>
    Public Shared Function EndTransaction(ByVal Result As Boolean) As Boolean
        Return m_DB IsNot Nothing AndAlso m_DB.EndTransaction(Result)
    End Function

    ''' <summary>Runs a query whose values are @p0, @p1, ...; Nothing, with Error set, when it fails.</summary>
    Friend Shared Function Query(ByVal Method As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        Dim rows As DataTable = Nothing
        If IsConnected() AndAlso m_DB.ExecuteQueryWithResultNoNbr(Sql, rows, Values) Then Return rows
        [Error].InitWithString("Cannot read the stock server", EErrorLevel.EError, "GGStock", Method, Sql, "", 0, "")
        Return Nothing
    End Function

    ''' <summary>Runs a statement whose values are @p0, @p1, ...; False, with Error set, when it fails.</summary>
    Friend Shared Function Execute(ByVal Method As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As Boolean
        If IsConnected() AndAlso m_DB.ExecuteQuery(Sql, Values) Then Return True
        [Error].InitWithString("Cannot write to the stock server", EErrorLevel.EError, "GGStock", Method, Sql, "", 0, "")
        Return False
    End Function
End Class

''' <summary>The link to the stock server, as the sale screen shows and reconnects it.</summary>
Friend Class GStockServerManager
    Implements IServerManager

    Public ReadOnly Property Name As String Implements IServerManager.Name
        Get
            Return "Stock server"
        End Get
    End Property

    Public Function IsConnected() As Boolean Implements IServerManager.IsConnected
        Return GGStock.IsConnected()
    End Function

    Public Function Reconnect() As Boolean Implements IServerManager.Reconnect
        Return GGStock.Init()
    End Function
End Class

''' <summary>The settings of the databases of a server (its DSN).</summary>
Public Class GDatabaseConfigurator
    Private ReadOnly m_Dsn As String

    Friend Sub New(ByVal Dsn As String)
        m_Dsn = Dsn
    End Sub

    ''' <summary>
    ''' The DSN of a company's database: the server keeps every company in the one database of its
    ''' DSN (an Access file unless the DSN is kept as a SQL Server one). Nothing when that database
    ''' is not there.
    ''' </summary>
    Public Function GetDSN(ByVal CompanyCode As String) As GDsn
        Dim dsn As New GDsn()
        If dsn.Find(m_Dsn, EDBDriverType.GDBDRIVER_Access) OrElse dsn.Find(m_Dsn, EDBDriverType.GDBDRIVER_SQLServer) Then Return dsn
        If Not File.Exists(GDsn.FileOf(m_Dsn)) Then Return Nothing
        Return GDsn.MakeDsnAccess(m_Dsn, GDsn.FileOf(m_Dsn))
    End Function
End Class
