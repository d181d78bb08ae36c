Imports GBasic

''' <summary>
''' An invoice of a contract customer for a period (table Invoice), with its lines: those it bills,
''' its payment lines and its lines of information (table InvoiceDetail).
''' </summary>
Public Class GInvoice
    Friend Shared ReadOnly Columns() As String = {"CompanyCode", "Code", "IType", "Status", "StartDate", "EndDate", "InvoiceDate", "PaymentDate", "CurrencyCode",
        "Group_CompanyCode", "Group_Type", "Group_Code", "ContractCustomer_CompanyCode", "ContractCustomer_Code", "MoreInfo",
        "DetailAmount", "SaleAmount", "TaxAmount", "ExtraDiscount", "PartialPayment", "InvoiceAmount"}

    Public ReadOnly CompanyCode, Code, CurrencyCode, Group_CompanyCode, Group_Type, Group_Code, ContractCustomer_CompanyCode, ContractCustomer_Code As New GBString()
    Public IType As EInvoiceType
    Public Status As EInvoiceStatus
    Public IDateMode As EIDateMode
    Public ReadOnly StartDate, EndDate, InvoiceDate, PaymentDate As New GBDate()
    Public ReadOnly MoreInfo As New GBBoolean()
    ''' <summary>
    ''' The lines' total, the sales paid at the cash desk, the tax in the lines, the discount and
    ''' payment taken off, and what is left to pay (InvoiceAmount); the payment lines' totals and
    ''' the customer's invoices and payments so far.
    ''' </summary>
    Public ReadOnly DetailAmount, SaleAmount, TaxAmount, ExtraDiscount, PartialPayment, InvoiceAmount,
        SalePayDetailAmount, TermPayDetailAmount, InvoiceAmountTotal, PaymentAmountTotal As New GBDouble()
    ''' <summary>The vouchers of the sales it covers.</summary>
    Public InvoiceVouchers As New GCollectionGBString()
    Public InvoiceDetails As New GCollectionGInvoiceDetail()
    Public SalePaymentDetails, TermPaymentDetails As New GCollectionGSalePaymentDetail()
    Public InformationDetails As New GCollectionGInvoiceDetail()

    Private Shared ReadOnly Property GI As GGInvoicing = New GIGlobal().GI

    ''' <summary>Reads the invoice from its row, and its lines.</summary>
    Friend Function Load(ByVal Row As DataRow) As Boolean
        GRecord.Load(Me, Row)
        Dim rows As DataTable = GI.Query("Load", "SELECT * FROM InvoiceDetail WHERE CompanyCode = @p0 AND Invoice_Code = @p1 ORDER BY IDType, Num", CompanyCode.Value, Code.Value)
        If rows Is Nothing Then Return False
        InvoiceDetails = New GCollectionGInvoiceDetail()
        SalePaymentDetails = New GCollectionGSalePaymentDetail()
        TermPaymentDetails = New GCollectionGSalePaymentDetail()
        InformationDetails = New GCollectionGInvoiceDetail()
        For Each detailRow As DataRow In rows.Rows
            Dim line As New GInvoiceDetail()
            GRecord.Load(line, detailRow)
            Select Case line.IDType
                Case EInvoiceDetailType.ESalePayment : SalePaymentDetails.Add(line)
                Case EInvoiceDetailType.ETermPayment : TermPaymentDetails.Add(line)
                Case EInvoiceDetailType.EInformation : InformationDetails.Add(line)
                Case Else : InvoiceDetails.Add(line)
            End Select
        Next
        Return True
    End Function

    ''' <summary>The lines given free: billed nothing for a quantity.</summary>
    Public ReadOnly Property NumberOfDetailFree As Integer
        Get
            Return InvoiceDetails.Where(Function(d) d.Amount.Value = 0 AndAlso d.Quantity.Value <> 0).Count()
        End Get
    End Property

    ''' <summary>True when every line is cancelled (its sales cancelled, quantity 0).</summary>
    Public Function IsAllDetailCancelled() As Boolean
        Return InvoiceDetails.All(Function(d) d.Quantity.Value = 0)
    End Function

    ''' <summary>Stores the invoice under the next number of its company.</summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Return GI.Commit(GCommit, Function()
                                      Dim rows As DataTable = GI.Query("AddNew", "SELECT MAX(CAST(Code AS INTEGER)) FROM Invoice WHERE CompanyCode = @p0", CompanyCode.Value)
                                      If rows Is Nothing Then Return False
                                      Code.Value = CStr(GBConvert.FieldNumber(rows.Rows(0)(0)) + 1)
                                      Return GI.Insert("Invoice", Columns, Me)
                                  End Function)
    End Function

    ''' <summary>Writes the invoice over its row.</summary>
    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Return GI.Commit(GCommit, Function() GI.Update("Invoice", Columns, 2, Me))
    End Function

    Private Function AddNewDetails(ByVal GCommit As Boolean, ByVal ParamArray Lists() As IEnumerable(Of GInvoiceDetail)) As Boolean
        Return GI.Commit(GCommit, Function() Lists.SelectMany(Function(l) l).All(Function(d)
                                                                                    d.CompanyCode.Value = CompanyCode.Value
                                                                                    d.Invoice_Code.Value = Code.Value
                                                                                    Return GI.Insert("InvoiceDetail", GInvoiceDetail.Columns, d)
                                                                                End Function))
    End Function

    ''' <summary>Stores the lines it bills.</summary>
    Public Function AddNewAllInvoiceDetail(ByVal GCommit As Boolean) As Boolean
        Return AddNewDetails(GCommit, InvoiceDetails)
    End Function

    Public Function AddNewAllPaymentDetail(ByVal GCommit As Boolean) As Boolean
        Return AddNewDetails(GCommit, SalePaymentDetails, TermPaymentDetails)
    End Function

    Public Function AddNewAllInformationDetail(ByVal GCommit As Boolean) As Boolean
        Return AddNewDetails(GCommit, InformationDetails)
    End Function

    ''' <summary>Deletes every stored line of the invoice.</summary>
    Public Function DeleteAllDetail(ByVal GCommit As Boolean) As Boolean
        Return GI.Commit(GCommit, Function() GI.Execute("DeleteAllDetail", "DELETE FROM InvoiceDetail WHERE CompanyCode = @p0 AND Invoice_Code = @p1", CompanyCode.Value, Code.Value))
    End Function

    ''' <summary>The payment date: the invoice's date and the delay of the settings.</summary>
    Public Function CalculatePaymentDate() As Boolean
        PaymentDate.Value = InvoiceDate.Value.AddDays(GI.IConfig.PaymentDelay)
        Return True
    End Function

    ''' <summary>Dates the invoice as IDateMode says.</summary>
    Public Sub CalculateInvoiceDate()
        If IDateMode = EIDateMode.EIDMEndDate Then InvoiceDate.Value = EndDate.StartOfDay
    End Sub

    ''' <summary>Rounds what is left to pay to the main currency's precision.</summary>
    Public Sub RoundAmount()
        InvoiceAmount.Value = GGInvoicing.GD.MainCurrency.RoundCurrencyPrecision(InvoiceAmount.Value)
    End Sub

    ''' <summary>Validates the invoice and stores it as it stands.</summary>
    Public Function Validate(ByVal GCommit As Boolean) As Boolean
        Status = EInvoiceStatus.EValidate
        Return Update(GCommit)
    End Function
End Class

''' <summary>A line of an invoice (table InvoiceDetail): what it bills, a payment or an information.</summary>
Public Class GInvoiceDetail
    Friend Shared ReadOnly Columns() As String = {"CompanyCode", "Invoice_Code", "Num", "IDType", "OperationDate", "AccountingDate", "Reference", "Label", "Quantity", "UnitPrice", "Amount", "TaxRate"}

    Public ReadOnly CompanyCode, Invoice_Code, Reference, Label As New GBString()
    Public Num As Short
    Public IDType As EInvoiceDetailType
    Public ReadOnly OperationDate, AccountingDate As New GBDate()
    ''' <summary>The amount includes the tax, at TaxRate percent.</summary>
    Public ReadOnly Quantity, UnitPrice, Amount, TaxRate As New GBDouble()
End Class

Public Class GCollectionGInvoiceDetail
    Inherits GGenericCollection(Of GInvoiceDetail)
End Class

''' <summary>The payment lines of an invoice (lines of a payment type).</summary>
Public Class GCollectionGSalePaymentDetail
    Inherits GGenericCollection(Of GInvoiceDetail)
End Class

''' <summary>
''' The follow-up of the invoices of a type of a contract customer (table CCFollowUp): the last
''' moment invoiced, from which its next invoice starts.
''' </summary>
Public Class GCCFollowUp
    Private Shared ReadOnly Columns() As String = {"CompanyCode", "ContractCustomerCompanyCode", "ContractCustomerCode", "IType", "LastInvoiceDate"}

    Public ReadOnly CompanyCode, ContractCustomerCompanyCode, ContractCustomerCode As New GBString()
    Public IType As EInvoiceType
    Public ReadOnly LastInvoiceDate As New GBDate()

    Private Shared ReadOnly Property GI As GGInvoicing = New GIGlobal().GI

    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Return GI.Commit(GCommit, Function() GI.Insert("CCFollowUp", Columns, Me))
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Return GI.Commit(GCommit, Function() GI.Update("CCFollowUp", Columns, 4, Me))
    End Function

    ''' <summary>
    ''' The last moment invoiced for a group: the end of the last validated invoice of this type of
    ''' the customer for the group; False when it has none.
    ''' </summary>
    Public Function FindLastInvoiceDate(ByVal Group As GData.GGroup, ByRef LastDate As GBDate) As Boolean
        Dim rows As DataTable = GI.Query("FindLastInvoiceDate", "SELECT MAX(EndDate) FROM Invoice WHERE CompanyCode = @p0 AND ContractCustomer_CompanyCode = @p1 AND ContractCustomer_Code = @p2 AND IType = @p3 AND Group_Code = @p4 AND Status = @p5",
                                         CompanyCode.Value, ContractCustomerCompanyCode.Value, ContractCustomerCode.Value, CInt(IType), Group.Code.Value, CInt(EInvoiceStatus.EValidate))
        If rows Is Nothing OrElse GBConvert.FieldValue(rows.Rows(0)(0)) Is Nothing Then Return False
        If LastDate Is Nothing Then LastDate = New GBDate()
        LastDate.SQLToVB(rows.Rows(0)(0))
        Return True
    End Function
End Class
