Imports GBasic

''' <summary>
''' The follow-up of a contract customer, which the invoicing engine calls to make, calculate and
''' validate its invoices and to work out its figures: a plug-in for a kind of contract inherits it.
''' The engine fills the figures of the sales; the plug-in adds those of its contract.
''' </summary>
Public MustInherit Class GAbstractContractFollowup
    Public ContractCustomer As New GData.GContractCustomer()
    ''' <summary>The groups of tickets by which a customer invoiced by group is invoiced (GetGroupOut).</summary>
    Public ReadOnly GroupOuts As New List(Of GData.GGroup)
    ''' <summary>
    ''' The sales, the payments at the cash desk, what invoices billed of them and what is left to
    ''' invoice; the EUR ones in the second currency. GI.Generate fills TurnOver, TurnOverEUR,
    ''' TurnOverInvoice and InvoiceRest; the payments have no source in these databases and stay 0.
    ''' </summary>
    Public ReadOnly TurnOver, TurnOverEUR, SalePayment, SalePaymentEUR, TurnOverInvoice, SalePaymentInvoice,
        InvoiceRest, InvoiceRestEUR, TermPayment, TermPaymentEUR As New GBDouble()

    ''' <summary>
    ''' The engines, which the plug-ins name bare as they named the global objects of their
    ''' libraries (their Imports of the default instances can't make them bare in .NET).
    ''' </summary>
    Protected ReadOnly Property GI As GGInvoicing = New GIGlobal().GI
    Protected ReadOnly Property GD As GData.GGData = GGInvoicing.GD
    Protected ReadOnly Property GA As GAccount.GGAccount = GGInvoicing.GA

    Public MustOverride Function AddNewInvoice(ByRef StartDate As GBDate, ByRef EndDate As GBDate, ByRef Inv As GBDate, ByRef Group As GData.GGroup, ByRef InvoiceVouchers As GCollectionGBString, ByRef IDateMode As EIDateMode, ByRef NbInvoice As Short) As Boolean
    Public MustOverride Function CalculateInvoice(ByRef Invoice As GInvoice, ByRef WithPersist As Boolean, ByRef IGlobal As Boolean) As Boolean
    Public MustOverride Function Generate() As Boolean
    ''' <summary>Adds the contract's own lines to an invoice of sales, numbered from n.</summary>
    Public MustOverride Function CalculateMoreInvoiceDetail(ByRef Invoice As GInvoice, ByRef n As Short) As Boolean
    Public MustOverride Function ValidateInvoice(ByRef Invoice As GInvoice, ByRef GCommit As Boolean) As Boolean

    ''' <summary>
    ''' Lists in GroupOuts the groups of tickets of the customer's company (GI.MakeGroupTicketCollection)
    ''' when it is invoiced by group; none otherwise.
    ''' </summary>
    Public Function GetGroupOut() As Boolean
        GroupOuts.Clear()
        If Not ContractCustomer.InvoicingWithGroup.Value Then Return True
        Dim groupType As GBString = GD.GetGroupTypeCode(GData.EGroupTypeCode.EGroupe)
        For Each code As String In GI.MakeGroupTicketCollection(ContractCustomer).Select(Function(g) g.Value).Distinct()
            Dim group As New GData.GGroup()
            group.CompanyCode.Value = ContractCustomer.CompanyCode.Value
            group.GroupType_Code.Value = groupType.Value
            group.Code.Value = code
            GroupOuts.Add(group)
        Next
        Return True
    End Function
End Class
