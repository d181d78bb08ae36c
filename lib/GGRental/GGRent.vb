Imports GBasic
Imports GDevice

''' <summary>Hands out the one GGRent engine of the process.</summary>
Public Class GRentGlobal
    Private Shared ReadOnly m_GRent As New GGRent()

    Public ReadOnly Property GRent() As GGRent
        Get
            Return m_GRent
        End Get
    End Property
End Class

''' <summary>The query of the price groups a company sells (columns tCode and CodeLabel).</summary>
Public Delegate Function DStandardReqPriceGroup(ByVal CompanyCode As GBString) As String
''' <summary>The query of the price groups of a contract customer (columns tCode and CodeLabel); "" when it has none.</summary>
Public Delegate Function DPriceGroupOfContractCustomer(ByVal ContractCustomer As GData.GContractCustomer) As String
''' <summary>The ticket code (and usage) that a key of the keyboard stands for; False when it stands for none.</summary>
Public Delegate Function DFindTicketShortcutKey(ByVal KeyCode As Short, ByVal Shift As Short, ByRef TicketCode As String) As Boolean

''' <summary>
''' The rental engine: the link to the rental server, which keeps the rentals of articles to the
''' clients, those closed (RentalHisto) and the guarantees the clients leave. The server is its
''' database (DSN GGRental, the SQLite file GPath\DB\GGRental.MDB unless the DSN names another).
''' The rental window (ShowMainRental) lets the cashier rent articles to a client, written on his
''' badge, or take them back; the sale screen then saves what it chose and books the prices. The
''' badges are written and read by the print task, on the support that SetCodeDecodeParameter
''' names.
''' </summary>
Public Class GGRent
    Private Const Dsn As String = "GGRental"

    Private m_DB As GMDB
    Private m_Support As GData.GPrintSupport

    ''' <summary>The last error of the engine.</summary>
    Public ReadOnly Property [Error] As New GError()

    ''' <summary>The company whose rentals the engine works on.</summary>
    Public ReadOnly Property CompanyCode As New GBString()
    Public ReadOnly Property CashdeskCode As New GBString()
    Public ReadOnly Property CashdeskModelCode As New GBString()
    ''' <summary>The package price group the rental window offers first.</summary>
    Public ReadOnly Property defautlPriceGroup As New GBString()
    ''' <summary>The cashier, who makes the rentals.</summary>
    Public Property Cashier As GData.GCashier
    ''' <summary>Whether the prices of the rentals chosen in the window are paid now; the window sets it.</summary>
    Public ReadOnly Property returnWithPayment As New GBBoolean()
    ''' <summary>What the rental window was used for; the window sets it.</summary>
    Public Property RFunction As ERentalFunction
    ''' <summary>
    ''' True while a client's rental is in progress in the sale: the rental window opens again on
    ''' that client (GGC.Client). The sale screen clears it when it drops the client.
    ''' </summary>
    Public Property Location As Boolean

    ''' <summary>The rentals that the window chose (the client's badge): new ones, given back, exchanged, kept, to pay.</summary>
    Public Property BadgeRentals As GCollectionGRental
    ''' <summary>The rentals of articles exchanged in the window (their Replacement the rental of the new article).</summary>
    Public Property ExchangeRentals As GCollectionGRental
    ''' <summary>The rentals given back earlier and not paid, that the window takes the payment of.</summary>
    Public Property ReturnRentals As GCollectionGRental

    ''' <summary>The guarantee the client leaves with his new rentals; saved with the first of them.</summary>
    Friend Property Guarantee As GGuarantee

    Friend Shared ReadOnly Property GB() As GGBasic
        Get
            Return New GBGlobal().GB
        End Get
    End Property

    ''' <summary>The engine the rental database runs on, which decides how values are written in SQL.</summary>
    Public ReadOnly Property BaseType As EDBDriverType
        Get
            Return If(m_DB Is Nothing, EDBDriverType.GDBDRIVER_Access, m_DB.BaseType)
        End Get
    End Property

    ''' <summary>
    ''' Opens the link to the rental server for a company. SQuery tells that the sale screen
    ''' reaches its servers through the query task; the rental server is reached the same way in
    ''' both cases. False, with Error set, when it can't be reached.
    ''' </summary>
    Public Function Init(ByVal CompanyCode As GBString, ByVal SQuery As Boolean) As Boolean
        Me.CompanyCode.Value = CompanyCode.Value
        Location = False
        Return InitDB()
    End Function

    ''' <summary>Opens the rental database; False, with Error set, when it can't.</summary>
    Public Function InitDB() As Boolean
        If m_DB IsNot Nothing Then m_DB.Dispose()
        m_DB = New GMDB()
        If m_DB.Init(Dsn) Then Return True
        m_DB = Nothing
        Return Fail("GGRent", "InitDB", "Cannot reach the rental server", Dsn)
    End Function

    ''' <summary>
    ''' The DSN of a company's rental database: the rental server keeps every company in the one
    ''' database of DSN GGRental (an Access file unless the DSN is kept as a SQL Server one).
    ''' Nothing when that database is not there.
    ''' </summary>
    Public Function GetDSN(ByVal CompanyCode As String) As GDsn
        Dim found As New GDsn()
        If found.Find(Dsn, EDBDriverType.GDBDRIVER_Access) OrElse found.Find(Dsn, EDBDriverType.GDBDRIVER_SQLServer) Then Return found
        If Not File.Exists(GDsn.FileOf(Dsn)) Then Return Nothing
        Return GDsn.MakeDsnAccess(Dsn, GDsn.FileOf(Dsn))
    End Function

    ''' <summary>Runs a statement on the rental database; False, with Error set, when it fails.</summary>
    Public Function ExecuteQuery(ByVal Sql As String) As Boolean
        Return Execute("GGRent", "ExecuteQuery", Sql)
    End Function

    Public Function BeginTransaction() As Boolean
        Return m_DB IsNot Nothing AndAlso m_DB.BeginTransaction()
    End Function

    ''' <summary>Keeps the transaction's changes when Result is True, undoes them otherwise.</summary>
    Public Function EndTransaction(ByVal Result As Boolean) As Boolean
        Return m_DB IsNot Nothing AndAlso m_DB.EndTransaction(Result)
    End Function

    ''' <summary>Records an error of the engine; always False, for the callers that return it.</summary>
    Friend Function Fail(ByVal [Class] As String, ByVal Method As String, ByVal Message As String, Optional ByVal Info As String = "") As Boolean
        [Error].InitWithString(Message, EErrorLevel.EError, [Class], Method, Info, "", 0, "")
        Return False
    End Function

    ''' <summary>Runs a query whose values are @p0, @p1, ...; Nothing, with Error set, when it fails.</summary>
    Friend Function Query(ByVal [Class] As String, ByVal Method As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        Dim rows As DataTable = Nothing
        If m_DB IsNot Nothing AndAlso m_DB.ExecuteQueryWithResultNoNbr(Sql, rows, Values) Then Return rows
        Fail([Class], Method, "Cannot read the rental server", Sql)
        Return Nothing
    End Function

    ''' <summary>Runs a statement whose values are @p0, @p1, ...; False, with Error set, when it fails.</summary>
    Friend Function Execute(ByVal [Class] As String, ByVal Method As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As Boolean
        If m_DB IsNot Nothing AndAlso m_DB.ExecuteQuery(Sql, Values) Then Return True
        Return Fail([Class], Method, "Cannot write to the rental server", Sql)
    End Function

    ''' <summary>Runs Action in a transaction of its own when GCommit, in the caller's otherwise.</summary>
    Friend Function Write(ByVal GCommit As Boolean, ByVal Action As Func(Of Boolean)) As Boolean
        If Not GCommit Then Return Action()
        If Not BeginTransaction() Then Return False
        Dim result As Boolean = Action()
        EndTransaction(result)
        Return result
    End Function

    ''' <summary>The rentals of a query, read from the rental database.</summary>
    Friend Function FindRentals(ByVal Method As String, ByVal Where As String, ByVal ParamArray Values() As Object) As GCollectionGRental
        Dim rows As DataTable = Query("GGRent", Method, "SELECT * FROM Rental WHERE " & Where & " ORDER BY StartDate, ArticleCode", Values)
        If rows Is Nothing Then Return Nothing
        Dim rentals As New GCollectionGRental()
        For Each row As DataRow In rows.Rows
            Dim rental As New GRental()
            rental.Load(row)
            rentals.Add(rental)
        Next
        Return rentals
    End Function

    ''' <summary>The guarantees a client of a company left; False, with Error set, when they can't be read.</summary>
    Public Function FindGuaranteeWithClientCode(ByVal CompanyCode As GBString, ByVal ClientCode As GBString, ByRef Guarantees As GCollectionGGuarantee) As Boolean
        Guarantees = New GCollectionGGuarantee()
        Dim rows As DataTable = Query("GGRent", "FindGuaranteeWithClientCode", "SELECT * FROM Guarantee WHERE CompanyCode = @p0 AND ClientCode = @p1 ORDER BY GuaranteeDate", CompanyCode.Value, ClientCode.Value)
        If rows Is Nothing Then Return False
        For Each row As DataRow In rows.Rows
            Dim guarantee As New GGuarantee()
            guarantee.Load(row)
            Guarantees.Add(guarantee)
        Next
        Return True
    End Function

    ''' <summary>Saves the guarantee the client leaves with his new rentals, once.</summary>
    Friend Function SaveGuarantee(ByVal CompanyCode As GBString, ByVal ClientCode As GBString) As Boolean
        If Guarantee Is Nothing Then Return True
        If Not Execute("GGRent", "SaveGuarantee", "INSERT INTO Guarantee (CompanyCode, ClientCode, PaymentTypeCode, Amount, GuaranteeDate) VALUES (@p0, @p1, @p2, @p3, @p4)",
                       CompanyCode.Value, ClientCode.Value, Guarantee.PaymentTypeCode.Value, Guarantee.Amount.Value, Now.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)) Then Return False
        Guarantee = Nothing
        Return True
    End Function

    ''' <summary>Hands the client's guarantees back once none of his articles is out.</summary>
    Friend Function ReleaseGuarantee(ByVal CompanyCode As GBString, ByVal ClientCode As GBString) As Boolean
        Return Execute("GGRent", "ReleaseGuarantee", "DELETE FROM Guarantee WHERE CompanyCode = @p0 AND ClientCode = @p1 AND NOT EXISTS (SELECT * FROM Rental WHERE CompanyCode = @p0 AND ClientCode = @p1 AND State = @p2)",
                       CompanyCode.Value, ClientCode.Value, CInt(ERentState.ERSBadge))
    End Function

    ''' <summary>The support of this computer that the badges of the rentals are written and read on.</summary>
    Public Sub SetCodeDecodeParameter(ByVal Support As GData.GPrintSupport)
        m_Support = Support
    End Sub

    ''' <summary>
    ''' Writes the client's rentals on his badge through the print task, on the support of
    ''' SetCodeDecodeParameter: those of Rentals that are out after the window's choices (on the
    ''' badge or kept, and the new article of each exchange). WithPrintingFormat prints a new badge
    ''' too, with the client and his articles; the rentals not yet saved then take its serial
    ''' number as their badge number. Otherwise the client's badge is written again, and must be
    ''' the one in the reader. Request holds the request, and the badge's serial number, at the end.
    ''' </summary>
    Public Function CodeRental(ByVal WithPrintingFormat As Boolean, ByVal Rentals As GCollectionGRental, ByRef Request As GRequest) As Boolean
        If Rentals Is Nothing OrElse Rentals.Count = 0 Then Return Fail("GGRent", "CodeRental", "No rental to write on the badge")
        Dim onBadge As New List(Of GRental)
        For Each rental As GRental In Rentals
            Select Case rental.State
                Case ERentState.ERSBadge
                    If RFunction = ERentalFunction.ESale Then onBadge.Add(rental)
                Case ERentState.ERSKept
                    onBadge.Add(rental)
                Case ERentState.ERSExchanged
                    If rental.Replacement IsNot Nothing Then onBadge.Add(rental.Replacement)
            End Select
        Next
        Dim first As GRental = Rentals.Item(1)
        If Request Is Nothing Then Request = New GRequest()
        Request.ClientCode.Value = first.ClientCode.Value
        Request.SerialNumberToCheck.Value = If(WithPrintingFormat, "", first.BadgeNumber.Value)
        For Each rental As GRental In onBadge
            Request.Data.Add(rental.BadgeData())
        Next
        If WithPrintingFormat Then
            Dim client As GGCLient.GClient = New GGCLient.GGCGlobal().GGC.Client
            If client IsNot Nothing Then Request.Lines.Add(client.Code.Value & " " & client.Name.Value & " " & client.SurName.Value)
            For Each rental As GRental In onBadge
                Request.Lines.Add(rental.articleCode.Value & " " & rental.TicketLabel.Value & " " & rental.startDate.DateFormatString & " - " & rental.EstimateEndDate.DateFormatString)
            Next
        End If
        If Not SendRequest(ERequestType.EWriteRental, Request) Then Return False
        For Each rental As GRental In onBadge
            If Not rental.IsOnBadge Then rental.BadgeNumber.Value = Request.SerialNumber.Value
        Next
        Return True
    End Function

    ''' <summary>Reads the badge in the reader of the support of SetCodeDecodeParameter; False when none could be read.</summary>
    Friend Function ReadBadge(ByRef SerialNumber As String) As Boolean
        Dim request As New GRequest()
        If Not SendRequest(ERequestType.EReadRental, request) Then Return False
        SerialNumber = request.SerialNumber.Value
        Return True
    End Function

    ''' <summary>
    ''' Hands a request to the print task on the support of SetCodeDecodeParameter and waits until
    ''' it is done; True when it succeeded with a serial number.
    ''' </summary>
    Private Function SendRequest(ByVal RequestType As ERequestType, ByVal Request As GRequest) As Boolean
        If m_Support Is Nothing Then Return Fail("GGRent", "SendRequest", "No support to write or read the badges on")
        With Request
            .Code.Value = "Rental" & GB.InternalRef
            .CompanyCode.Value = CompanyCode.Value
            .CashDeskCode.Value = CashdeskCode.Value
            .CashDeskModelCode.Value = CashdeskModelCode.Value
            .UserCode.Value = If(Cashier Is Nothing, "", Cashier.Code.Value)
            .RequestType = RequestType
            .Quantity = 1
            .LocalPrinterCode = m_Support.Printer.LocalPrinterCode
            .DistantPrinterCode = m_Support.Printer.DistantPrinterCode
            .PaperSource = m_Support.PrinterSource.Value
            .Support = New GCodeAndCompany(m_Support.Support.Code.Value, m_Support.Support.CompanyCode.Value)
            .StartValidityDate.Value = Now
            .StopValidityDate.Value = Now
            .SerialNumber.Value = ""
            .Status = ERequestStatus.ERSWaiting
            If Not .AddNew() Then Return Fail("GGRent", "SendRequest", "Cannot hand the request to the print task", .BuildFileName())
            If Not .WaitUntilBeginningTreatingRequest(10) Then
                .DeleteWait()
                Return Fail("GGRent", "SendRequest", "The print task does not answer", .BuildFileName())
            End If
            Dim done As Boolean = .WaitingStatus(m_Support.Support.Label.Value, m_Support.Printer.PrinterName, m_Support.Printer.LocalPrinterCode) AndAlso .SerialNumber.Value <> ""
            .DeleteInProcess(False)
            If Not done Then Return Fail("GGRent", "SendRequest", "The badge could not be " & If(RequestType = ERequestType.EReadRental, "read", "written") & " (" & .StatusText & ")", .BuildFileName())
        End With
        Return True
    End Function

    ''' <summary>
    ''' Opens the rental window over Owner. The price groups it offers come from the queries that
    ''' StandardReqPriceGroup (the company's) and PriceGroupOfContractCustomer (the client's contract
    ''' customer's) give; a key of the keyboard chooses a ticket through FindTicketShortcutKey. On
    ''' OK the window leaves its choices in RFunction, returnWithPayment, BadgeRentals,
    ''' ExchangeRentals and ReturnRentals, and the client in GGC.Client; cancelled, BadgeRentals is
    ''' empty.
    ''' </summary>
    Public Sub ShowMainRental(ByVal Owner As IWin32Window, ByVal StandardReqPriceGroup As DStandardReqPriceGroup, ByVal PriceGroupOfContractCustomer As DPriceGroupOfContractCustomer, ByVal FindTicketShortcutKey As DFindTicketShortcutKey)
        If BadgeRentals Is Nothing Then BadgeRentals = New GCollectionGRental()
        If ExchangeRentals Is Nothing Then ExchangeRentals = New GCollectionGRental()
        If ReturnRentals Is Nothing Then ReturnRentals = New GCollectionGRental()
        Guarantee = Nothing
        Using window As New frmMainRental(StandardReqPriceGroup, PriceGroupOfContractCustomer, FindTicketShortcutKey)
            window.ShowDialog(Owner)
        End Using
    End Sub
End Class
