Imports GBasic

''' <summary>Hands out the one GGInvoicing engine of the process.</summary>
Public Class GIGlobal
    Private Shared ReadOnly m_GI As New GGInvoicing()

    Public ReadOnly Property GI() As GGInvoicing
        Get
            Return m_GI
        End Get
    End Property
End Class

''' <summary>The invoicing settings: the one row of table Config of the invoicing database.</summary>
Public Class GIConfig
    ''' <summary>The invoices of amount 0 that are made all the same.</summary>
    Public NullInvoice As ENullInvoice
    ''' <summary>The days from an invoice's date to its payment date.</summary>
    Public PaymentDelay As Integer
End Class

''' <summary>
''' The invoicing engine: the invoicing database (DSN GInvoicing, the file GPath\DB\GInvoicing.MDB
''' unless LocalIni\ODBC.INI names another) with its settings, the invoices of the contract
''' customers and their follow-ups; the sales it invoices are those of the accounting database
''' (GA). A contract's follow-up (GAbstractContractFollowup) does its own part and calls the engine
''' for the rest with ByFollowup True (the engine then calls back only CalculateMoreInvoiceDetail);
''' the last argument of AddNewInvoice and CalculateInvoice, Nothing from the plug-ins, is not used.
''' </summary>
Public Class GGInvoicing
    Inherits GDsnEngine

    Public Sub New()
        MyBase.New("GInvoicing")
    End Sub
    Private DataDB As GMDB

    ''' <summary>The last error of the engine.</summary>
    Public ReadOnly Property Error_Renamed As New GError()
    Public ReadOnly Property IConfig As New GIConfig()
    ''' <summary>The company that invoices.</summary>
    Public ReadOnly Property CompanyCode As New GBString()

    Friend Shared ReadOnly Property GD As GData.GGData = New GData.GDGlobal().GD
    Friend Shared ReadOnly Property GA As GAccount.GGAccount = New GAccount.GAGlobal().GA

    ''' <summary>
    ''' Opens the invoicing database for a company, and the data database (GD, opened before) for
    ''' the groups of tickets, and reads the settings (none: all 0). False, said to the user, when
    ''' it can't.
    ''' </summary>
    Public Function Init(ByVal CompanyCode As GBString) As Boolean
        Me.CompanyCode.Value = CompanyCode.Value
        For Each old As GMDB In {DB, DataDB}
            If old IsNot Nothing Then old.Dispose()
        Next
        DB = New GMDB()
        DataDB = New GMDB()
        Dim rows As DataTable = Nothing
        If DB.Init("GInvoicing") AndAlso DataDB.Init(GD.DSN) AndAlso DB.ExecuteQueryWithResultNoNbr("SELECT * FROM Config", rows) Then
            If rows.Rows.Count > 0 Then GRecord.Load(IConfig, rows.Rows(0))
            Return True
        End If
        Call New GBGlobal().GB.ErrorInitMessage("Cannot open the invoicing database", "GGInvoicing", "Init", "GInvoicing")
        Return False
    End Function

    ''' <summary>Runs a query whose values are @p0, @p1, ...; Nothing, with Error_Renamed set, when it fails.</summary>
    Friend Function Query(ByVal Method As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        Dim rows As DataTable = Nothing
        If DB IsNot Nothing AndAlso DB.ExecuteQueryWithResultNoNbr(Sql, rows, Values) Then Return rows
        Error_Renamed.InitWithString("Cannot read the invoicing database", EErrorLevel.EError, "GGInvoicing", Method, Sql, "", 0, "")
        Return Nothing
    End Function

    ''' <summary>Runs a statement whose values are @p0, @p1, ...; False, with Error_Renamed set, when it fails.</summary>
    Friend Function Execute(ByVal Method As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As Boolean
        If DB IsNot Nothing AndAlso DB.ExecuteQuery(Sql, Values) Then Return True
        Error_Renamed.InitWithString("Cannot write the invoicing database", EErrorLevel.EError, "GGInvoicing", Method, Sql, "", 0, "")
        Return False
    End Function

    ''' <summary>Runs Work, inside a transaction of its own when GCommit is True (kept only when Work succeeds).</summary>
    Friend Function Commit(ByVal GCommit As Boolean, ByVal Work As Func(Of Boolean)) As Boolean
        If GCommit AndAlso Not DB.BeginTransaction() Then Return False
        Dim ok As Boolean = Work()
        If GCommit Then DB.EndTransaction(ok)
        Return ok
    End Function

    ''' <summary>Adds the row of an entity to a table (see GRecord).</summary>
    Friend Function Insert(ByVal Table As String, ByVal Columns() As String, ByVal Entity As Object) As Boolean
        Return Execute("Insert", "INSERT INTO " & Table & " (" & String.Join(", ", Columns) & ") VALUES (" & String.Join(", ", Columns.Select(Function(c, i) "@p" & i)) & ")",
                       Columns.Select(Function(c) GRecord.FieldValue(Entity, c)).ToArray())
    End Function

    ''' <summary>Writes an entity over its row, found by its first Keys columns.</summary>
    Friend Function Update(ByVal Table As String, ByVal Columns() As String, ByVal Keys As Integer, ByVal Entity As Object) As Boolean
        Return Execute("Update", "UPDATE " & Table & " SET " & String.Join(", ", Columns.Select(Function(c, i) c & " = @p" & i)) & " WHERE " & String.Join(" AND ", Columns.Take(Keys).Select(Function(c, i) c & " = @p" & i)),
                       Columns.Select(Function(c) GRecord.FieldValue(Entity, c)).ToArray())
    End Function

    ''' <summary>A date as the databases keep it, for a query parameter.</summary>
    Friend Shared Function DateParameter(ByVal Value As Date) As String
        Return Value.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Runs a query of the code's own; Result reads its rows (none when it fails).</summary>
    Public Function ExecuteQueryWithResultNoNbr(ByVal Sql As String, ByRef Result As GMDBResultSet) As Boolean
        Dim rows As DataTable = Query("ExecuteQueryWithResultNoNbr", Sql)
        Result = New GMDBResultSet(rows)
        Return rows IsNot Nothing
    End Function

    ''' <summary>
    ''' The invoice in progress of a type of a contract customer, for a group (Nothing: none), read
    ''' with its lines into Invoice; False when there is none.
    ''' </summary>
    Public Function FindInvoiceWithContractCustomer(ByVal CCCompanyCode As GBString, ByVal CCCode As GBString, ByVal Group As GData.GGroup, ByVal IType As EInvoiceType, ByRef Invoice As GInvoice) As Boolean
        Dim rows As DataTable = Query("FindInvoiceWithContractCustomer", "SELECT * FROM Invoice WHERE ContractCustomer_CompanyCode = @p0 AND ContractCustomer_Code = @p1 AND Group_Code = @p2 AND IType = @p3 AND Status = @p4",
                                      CCCompanyCode.Value, CCCode.Value, If(Group Is Nothing, "", Group.Code.Value), CInt(IType), CInt(EInvoiceStatus.EProgress))
        If rows Is Nothing OrElse rows.Rows.Count = 0 Then Return False
        If Invoice Is Nothing Then Invoice = New GInvoice()
        Return Invoice.Load(rows.Rows(0))
    End Function

    ''' <summary>The follow-up of a type of a contract customer, read into CCFollowUp; False when there is none.</summary>
    Public Function FindCCFollowup(ByVal CompanyCode As GBString, ByVal CCCompanyCode As GBString, ByVal CCCode As GBString, ByVal IType As EInvoiceType, ByRef CCFollowUp As GCCFollowUp) As Boolean
        Dim rows As DataTable = Query("FindCCFollowup", "SELECT * FROM CCFollowUp WHERE CompanyCode = @p0 AND ContractCustomerCompanyCode = @p1 AND ContractCustomerCode = @p2 AND IType = @p3",
                                      CompanyCode.Value, CCCompanyCode.Value, CCCode.Value, CInt(IType))
        If rows Is Nothing OrElse rows.Rows.Count = 0 Then Return False
        If CCFollowUp Is Nothing Then CCFollowUp = New GCCFollowUp()
        GRecord.Load(CCFollowUp, rows.Rows(0))
        Return True
    End Function

    ''' <summary>A sum of a query into Total (0 when there are no rows).</summary>
    Private Function Sum(ByVal Method As String, ByRef Total As GBDouble, ByVal Sql As String, ByVal ParamArray Values() As Object) As Boolean
        If Total Is Nothing Then Total = New GBDouble()
        Dim rows As DataTable = Query(Method, Sql, Values)
        If rows Is Nothing Then Return False
        Total.Value = GBConvert.FieldNumber(rows.Rows(0)(0))
        Return True
    End Function

    ''' <summary>What the validated invoices of a contract customer came to.</summary>
    Public Function GetInvoiceTotal(ByVal ContractCustomer As GData.GContractCustomer, ByRef Total As GBDouble) As Boolean
        Return Sum("GetInvoiceTotal", Total, "SELECT SUM(InvoiceAmount) FROM Invoice WHERE ContractCustomer_CompanyCode = @p0 AND ContractCustomer_Code = @p1 AND Status = @p2",
                   ContractCustomer.CompanyCode.Value, ContractCustomer.Code.Value, CInt(EInvoiceStatus.EValidate))
    End Function

    ''' <summary>The payments on the validated invoices of a contract customer (their payment lines).</summary>
    Public Function GetPaymentTotal(ByVal ContractCustomer As GData.GContractCustomer, ByRef Total As GBDouble) As Boolean
        Return Sum("GetPaymentTotal", Total, "SELECT SUM(D.Amount) FROM InvoiceDetail AS D, Invoice AS I WHERE D.CompanyCode = I.CompanyCode AND D.Invoice_Code = I.Code" &
                   " AND I.ContractCustomer_CompanyCode = @p0 AND I.ContractCustomer_Code = @p1 AND I.Status = @p2 AND D.IDType IN (@p3, @p4)",
                   ContractCustomer.CompanyCode.Value, ContractCustomer.Code.Value, CInt(EInvoiceStatus.EValidate), CInt(EInvoiceDetailType.ESalePayment), CInt(EInvoiceDetailType.ETermPayment))
    End Function

    ''' <summary>
    ''' The groups (of the kind EGroupe) of the tickets of a contract customer's company: each
    ''' group's code, keyed by the ticket's code and MinUnit (a ticket counts in its first group).
    ''' </summary>
    Public Function MakeGroupTicketCollection(ByVal ContractCustomer As GData.GContractCustomer) As GCollectionGBString
        Dim groups As New GCollectionGBString()
        Dim rows As DataTable = Nothing
        If DataDB.ExecuteQueryWithResultNoNbr("SELECT Group_Code, Ticket_Code, Ticket_MinUnit FROM GroupTicket WHERE CompanyCode = @p0 AND Group_Type = @p1", rows,
                                              ContractCustomer.CompanyCode.Value, GD.GetGroupTypeCode(GData.EGroupTypeCode.EGroupe).Value) Then
            For Each row As DataRow In rows.Rows
                Dim key As String = Trim(row("Ticket_Code")) & Trim(Str(row("Ticket_MinUnit")))
                If Not groups.ExistItem(key) Then groups.Add(New GBString(GBString.ConvertFromSQL(row("Group_Code"))), key)
            Next
        End If
        Return groups
    End Function

    ''' <summary>
    ''' The figures of the sales of a follow-up's customer: TurnOver, its sales not given free
    ''' (accounting database); TurnOverInvoice, what its validated invoices billed of them;
    ''' InvoiceRest, what is left to invoice; TurnOverEUR, the turnover in the second currency when
    ''' there is one.
    ''' </summary>
    Public Function Generate(ByVal Followup As GAbstractContractFollowup, ByVal ByFollowup As Boolean) As Boolean
        Dim cc As GData.GContractCustomer = Followup.ContractCustomer
        Dim sales As GMDBResultSet = Nothing
        If Not GA.ExecuteQueryWithResultNoNbr("SELECT SUM(Amount) FROM SaleOperation WHERE ContractCustomerCode = @p0 AND TicketCompanyCode = @p1 AND Amount <> 0", sales, cc.Code.Value, cc.CompanyCode.Value) Then Return False
        Followup.TurnOver.Value = GBConvert.FieldNumber(sales.rdoColumns(0))
        If Not Sum("Generate", Followup.TurnOverInvoice, "SELECT SUM(DetailAmount) FROM Invoice WHERE ContractCustomer_CompanyCode = @p0 AND ContractCustomer_Code = @p1 AND IType = @p2 AND Status = @p3",
                   cc.CompanyCode.Value, cc.Code.Value, CInt(EInvoiceType.EInvoice), CInt(EInvoiceStatus.EValidate)) Then Return False
        Followup.InvoiceRest.Value = Followup.TurnOver.Value - Followup.TurnOverInvoice.Value
        Dim converted As Double
        If GD.SecondCurrency IsNot Nothing Then
            If Not GD.MainCurrency.Convert(Followup.TurnOver.Value, GD.SecondCurrency, converted) Then Return False
            Followup.TurnOverEUR.Value = converted
        End If
        Return True
    End Function

    ''' <summary>
    ''' Makes the invoice of the sales of a follow-up's customer for a period: from just after its
    ''' last invoiced moment (its follow-up of type EInvoice; else the season's start) to the end of
    ''' EndDate's day, calculated by the follow-up and stored with its lines when it has any (none
    ''' when StartDate, given, is later). NbInvoice counts the invoices made.
    ''' </summary>
    Public Function AddNewInvoice(ByVal StartDate As GBDate, ByVal EndDate As GBDate, ByVal Inv As GBDate, ByVal Group As GData.GGroup, ByVal Followup As GAbstractContractFollowup, ByVal ByFollowup As Boolean, ByVal Invoice As GInvoice, ByRef NbInvoice As Short, ByVal Reserved As Object) As Boolean
        Dim cc As GData.GContractCustomer = Followup.ContractCustomer
        Dim last As New GCCFollowUp()
        Invoice.StartDate.Value = GD.GDConfig.StartDate.Value
        If FindCCFollowup(CompanyCode, cc.CompanyCode, cc.Code, EInvoiceType.EInvoice, last) AndAlso Not last.LastInvoiceDate.DateIsNull Then Invoice.StartDate.Value = last.LastInvoiceDate.Value.AddSeconds(1)
        Invoice.EndDate.Value = EndDate.EndOfDay
        If (Not StartDate.DateIsNull AndAlso StartDate.Value > Invoice.StartDate.Value) OrElse Invoice.StartDate.Value >= Invoice.EndDate.Value Then Return True
        Invoice.CompanyCode.Value = CompanyCode.Value
        Invoice.IType = EInvoiceType.EInvoice
        Invoice.Status = EInvoiceStatus.EProgress
        Invoice.InvoiceDate.Value = Inv.Value
        Invoice.CurrencyCode.Value = GD.MainCurrency.Code.Value
        Invoice.ContractCustomer_CompanyCode.Value = cc.CompanyCode.Value
        Invoice.ContractCustomer_Code.Value = cc.Code.Value
        If Group IsNot Nothing Then
            Invoice.Group_CompanyCode.Value = Group.CompanyCode.Value
            Invoice.Group_Type.Value = Group.GroupType_Code.Value
            Invoice.Group_Code.Value = Group.Code.Value
        End If
        If Not Followup.CalculateInvoice(Invoice, False, True) Then Return False
        If Invoice.InvoiceDetails.Count = 0 Then Return True
        If Not (Invoice.AddNew(True) AndAlso Invoice.AddNewAllInvoiceDetail(True) AndAlso Invoice.AddNewAllPaymentDetail(True)) Then Return False
        NbInvoice += 1S
        Return True
    End Function

    ''' <summary>
    ''' Calculates an invoice of sales: a line per sale of its customer in its period not given
    ''' free (accounting database), then those the follow-up adds (CalculateMoreInvoiceDetail); the
    ''' tax in their amounts, the customer's totals, the invoice's dates and its amount (lines less
    ''' sales, extra discount and partial payment). WithPersist stores the lines in place of the
    ''' old ones. A global invoice (IGlobal) is calculated as any other.
    ''' </summary>
    Public Function CalculateInvoice(ByVal Invoice As GInvoice, ByVal WithPersist As Boolean, ByVal IGlobal As Boolean, ByVal Followup As GAbstractContractFollowup, ByVal ByFollowup As Boolean, ByVal Reserved As Object) As Boolean
        Dim cc As GData.GContractCustomer = Followup.ContractCustomer
        Dim sales As GMDBResultSet = Nothing
        If Not GA.ExecuteQueryWithResultNoNbr("SELECT OperationDate, TicketCode, TicketMinUnit, TicketQuantity, Amount FROM SaleOperation WHERE ContractCustomerCode = @p0 AND TicketCompanyCode = @p1 AND Amount <> 0 AND OperationDate >= @p2 AND OperationDate <= @p3 ORDER BY OperationDate",
                                              sales, cc.Code.Value, cc.CompanyCode.Value, DateParameter(Invoice.StartDate.Value), DateParameter(Invoice.EndDate.Value)) Then Return False
        Invoice.InvoiceDetails = New GCollectionGInvoiceDetail()
        Dim n As Short = 1
        Do While Not sales.EOF
            Dim line As New GInvoiceDetail() With {.IDType = EInvoiceDetailType.EInvoice, .Num = n}
            Dim ticket As New GData.GTicket()
            line.OperationDate.SQLToVB(sales.rdoColumns("OperationDate"))
            line.AccountingDate.Value = line.OperationDate.Value
            line.Reference.SQLToVB(sales.rdoColumns("TicketCode"))
            line.Quantity.SQLToVB(sales.rdoColumns("TicketQuantity"))
            line.Amount.SQLToVB(sales.rdoColumns("Amount"))
            line.UnitPrice.Value = If(line.Quantity.Value = 0, 0, line.Amount.Value / line.Quantity.Value)
            If Not GD.FindTicket(cc.CompanyCode, line.Reference, CShort(sales.rdoColumns("TicketMinUnit").Value), ticket) OrElse Not GD.FindTaxRate(Invoice.CompanyCode, ticket.TaxCode, line.OperationDate, line.TaxRate) Then Return False
            line.Label.Value = ticket.Label.Value
            Invoice.InvoiceDetails.Add(line)
            n += 1S
            sales.MoveNext()
        Loop
        If Not Followup.CalculateMoreInvoiceDetail(Invoice, n) Then Return False
        Invoice.DetailAmount.Value = Invoice.InvoiceDetails.Sum(Function(d) d.Amount.Value)
        Invoice.TaxAmount.Value = GD.MainCurrency.RoundCurrencyPrecision(Invoice.InvoiceDetails.Sum(Function(d) d.Amount.Value * d.TaxRate.Value / (100 + d.TaxRate.Value)))
        If Not (GetInvoiceTotal(cc, Invoice.InvoiceAmountTotal) AndAlso GetPaymentTotal(cc, Invoice.PaymentAmountTotal) AndAlso Invoice.CalculatePaymentDate()) Then Return False
        Invoice.CalculateInvoiceDate()
        If WithPersist AndAlso Not (Invoice.DeleteAllDetail(True) AndAlso Invoice.AddNewAllInvoiceDetail(True) AndAlso Invoice.AddNewAllPaymentDetail(True)) Then Return False
        Invoice.InvoiceAmount.Value = Invoice.DetailAmount.Value - Invoice.SaleAmount.Value - Invoice.ExtraDiscount.Value - Invoice.PartialPayment.Value
        Invoice.RoundAmount()
        Return True
    End Function
End Class

''' <summary>
''' The rows of the invoicing database as objects: each column of a table is the public field of
''' the same name, a GBString, GBDate, GBDouble or GBBoolean, or a number or a kind.
''' </summary>
Friend Module GRecord
    ''' <summary>The value of a field for a query parameter; a null date is NULL.</summary>
    Function FieldValue(ByVal Entity As Object, ByVal Name As String) As Object
        Dim value As Object = Entity.GetType().GetField(Name).GetValue(Entity)
        If TypeOf value Is GBDate Then Return If(value.DateIsNull, Nothing, GGInvoicing.DateParameter(value.Value))
        If TypeOf value Is GBString OrElse TypeOf value Is GBDouble OrElse TypeOf value Is GBBoolean Then Return value.Value
        Return CInt(value)
    End Function

    ''' <summary>Fills the fields of an entity from the columns of a row.</summary>
    Sub Load(ByVal Entity As Object, ByVal Row As DataRow)
        For Each column As DataColumn In Row.Table.Columns
            Dim field As Reflection.FieldInfo = Entity.GetType().GetField(column.ColumnName)
            If field Is Nothing Then Continue For
            Dim value As Object = field.GetValue(Entity)
            If TypeOf value Is GBDate OrElse TypeOf value Is GBString OrElse TypeOf value Is GBDouble OrElse TypeOf value Is GBBoolean Then
                value.SQLToVB(Row(column))
            Else
                Dim number As Integer = CInt(GBConvert.FieldNumber(Row(column)))
                field.SetValue(Entity, If(field.FieldType.IsEnum, [Enum].ToObject(field.FieldType, number), Convert.ChangeType(number, field.FieldType)))
            End If
        Next
    End Sub
End Module
