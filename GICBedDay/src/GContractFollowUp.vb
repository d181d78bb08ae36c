' Computes day-based turnover figures and builds credit invoices (type ECreditInvoice) for one
' contract customer from its zero-amount sale operations. Each sale row is spread over consecutive
' days (days per unit times ticket usage), its quantity is added to every covered day, and each
' day is priced so that only quantity above Contract.NumberOfDay is charged, except on Saturdays
' of six-day contracts where all of it is charged. Generate fills the DTurnOver totals through
' GenerateDTurnOver and then derives the remaining amounts, while AddNewInvoice goes through
' AddNewInvoiceExceeding, CalculateInvoice, CalculateInvoiceExceeding and CalculateInvoiceDetail.
' Quantities on validated credit invoices, loaded by GenerateAlreadyInvoicing, are either
' subtracted from new details or valued as already-invoiced amounts. ValidateInvoice stores the
' invoice end date in the follow-up record, and the next credit invoice starts one second after
' that date.
Option Strict Off
Option Explicit On

Imports UpgradeSupport.GInvoicingGIGlobal_definst
Imports UpgradeSupport.GDataGDGlobal_definst
Imports UpgradeSupport.GAccountGAGlobal_definst

Public Class GContractFollowup
    Inherits GInvoicing.GAbstractContractFollowup
    ''' <summary>
    ''' Supplies the ticket code and min unit that every day is priced with, plus the SixDays flag
    ''' and the NumberOfDay allowance used in all pricing branches; created in New.
    ''' </summary>
    Public Contract As GDCBedDay.GContract
    ''' <summary>
    ''' Per-day turnover lines filled by GenerateDTurnOver, keyed by the DB date string, with the
    ''' group code appended when the customer invoices by group.
    ''' </summary>
    Public DTurnOverDetails As GCollectionGTurnOverDetail
    ''' <summary>
    ''' Sum of all day amounts; DTurnOverNow holds only the days whose date is not after Now.
    ''' </summary>
    Public DTurnOver As GBasic.GBDouble
    Public DTurnOverNow As GBasic.GBDouble
    ''' <summary>
    ''' Value of quantities already on validated credit invoices (quantity times stored unit price);
    ''' the Now variant again stops at the current time.
    ''' </summary>
    Public DTurnOverInvoice As GBasic.GBDouble
    Public DTurnOverInvoiceNow As GBasic.GBDouble
    ''' <summary>
    ''' DTurnOver converted with MainCurrency.Convert, set only when GD.SecondCurrency exists.
    ''' </summary>
    Public DTurnOverEUR As GBasic.GBDouble

    ''' <summary>
    ''' Set by Generate as DTurnOverNow minus DTurnOverInvoiceNow plus the InvoiceRest value found
    ''' before Generate overwrote it.
    ''' </summary>
    Public InvoiceRestNow As GBasic.GBDouble

    ''' <summary>
    ''' Message texts loaded at the start of CalculateInvoiceDetail and joined with quantities to
    ''' build each detail label.
    ''' </summary>
    Private SSLabel1 As String
    Private SSLabel2 As String
    Private SSLabel3 As String

    ''' <summary>
    ''' Indexes passed with EMessage.EError to MMessage.FindMessage; the first three give label
    ''' texts, EerrorGroup the text of the grouped-customer error.
    ''' </summary>
    Private Enum ELabel
        ESlabel1 = 0
        ESlabel2
        ESlabel3
        EerrorGroup
    End Enum

#Region "Invoicing"
    ''' <summary>
    ''' Creates at most one credit invoice and then one regular invoice for the customer in the
    ''' given period, stopping before the second when the first fails.
    ''' </summary>
    Public Overrides Function AddNewInvoice(ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Inv As GBasic.GBDate, ByRef Group As GData.GGroup, ByRef InvoiceVouchers As GBasic.GCollectionGBString, ByRef IDateMode As GInvoicing.GDeclaration.EIDateMode, ByRef NbInvoice As Short) As Boolean
        Dim InvoiceExceeding As New GInvoicing.GInvoice
        Dim Invoice As GInvoicing.GInvoice
        Dim Retour As Boolean
        ' ajout des trop percu
        If ContractCustomer.InvoicingWithGroup.Value Then
            With GI.Error_Renamed
                Call .InitWithString(MMessage.FindMessage(GInvoicing.GDeclaration.EMessage.EError, ELabel.EerrorGroup), GBasic.GDeclaration.EErrorLevel.EError, "GContractFollowUp", "AddNewInvoice", ContractCustomer.Name.Value, "", 0, "")
            End With
            AddNewInvoice = False
            Exit Function
        End If
        Retour = True
        ' The credit invoice is built only when this lookup returns False; InvoiceExceeding only
        ' receives output from both lookups and is never used afterwards.
        If GI.FindInvoiceWithContractCustomer(ContractCustomer.CompanyCode, ContractCustomer.Code, Group, GInvoicing.GDeclaration.EInvoiceType.ECreditInvoice, InvoiceExceeding) = False Then
            Invoice = New GInvoicing.GInvoice
            Invoice.IDateMode = IDateMode
            Retour = AddNewInvoiceExceeding(StartDate, EndDate, Inv, Group, Invoice, NbInvoice)
            Invoice = Nothing
        End If
        ' Retour is still True here when a credit invoice was already found, so only a failed
        ' AddNewInvoiceExceeding prevents the regular invoice.
        If GI.FindInvoiceWithContractCustomer(ContractCustomer.CompanyCode, ContractCustomer.Code, Group, GInvoicing.GDeclaration.EInvoiceType.EInvoice, InvoiceExceeding) = False Then
            If Retour Then
                Invoice = New GInvoicing.GInvoice
                Invoice.InvoiceVouchers = InvoiceVouchers
                Invoice.IDateMode = IDateMode
                Retour = GI.AddNewInvoice(StartDate, EndDate, Inv, Group, Me, True, Invoice, NbInvoice, Nothing)
                Invoice = Nothing
            End If
        End If
        AddNewInvoice = Retour
    End Function

    ''' <summary>
    ''' Dispatches on the invoice type: credit invoices are rebuilt locally, every other type is
    ''' passed to GI.CalculateInvoice together with this object; IGlobal is not used on the credit
    ''' path.
    ''' </summary>
    Public Overrides Function CalculateInvoice(ByRef Invoice As GInvoicing.GInvoice, ByRef WithPersist As Boolean, ByRef IGlobal As Boolean) As Boolean
        Dim Retour As Boolean
        Retour = True
        If Invoice.IType = GInvoicing.GDeclaration.EInvoiceType.ECreditInvoice Then
            Retour = CalculateInvoiceExceeding(Invoice, WithPersist)
        Else
            Retour = GI.CalculateInvoice(Invoice, WithPersist, IGlobal, Me, True, Nothing)
        End If
        CalculateInvoice = Retour
    End Function

    ''' <summary>
    ''' Turnover must be computed before the rest figures below, which read the DTurnOver totals it
    ''' accumulates.
    ''' </summary>
    Public Overrides Function Generate() As Boolean
        Dim Retour As Boolean
        Dim DFD As Double
        Dim DFDEUR As Double
        Retour = True

        If Retour Then Retour = GenerateDTurnOver()

        If Retour Then Retour = GI.Generate(Me, True)

        ' DFD keeps InvoiceRest as it stands after the two steps, so both rests add the day-based
        ' difference to it; for example DTurnOver 500, DTurnOverInvoice 200 and InvoiceRest 50
        ' give a new InvoiceRest of 350.
        DFD = InvoiceRest.Value
        InvoiceRestNow.Value = DTurnOverNow.Value - DTurnOverInvoiceNow.Value + DFD
        InvoiceRest.Value = DTurnOver.Value - DTurnOverInvoice.Value + DFD
        ' These assignments run even when an earlier step returned False, and Retour is replaced
        ' by the conversion's result.
        If GD.SecondCurrency Is Nothing = False Then
            Retour = GD.MainCurrency.Convert(InvoiceRest.Value, GD.SecondCurrency, DFDEUR)
            InvoiceRestEUR.Value = DFDEUR
        End If
        Generate = Retour
    End Function

    ''' <summary>
    ''' Determines the credit invoice's start date from the follow-up record, fills the header,
    ''' calculates the invoice in memory and writes it only when it is worth keeping. FindInvoice
    ''' set to True means no invoice is written.
    ''' </summary>
    Private Function AddNewInvoiceExceeding(ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Inv As GBasic.GBDate, ByRef Group As GData.GGroup, ByRef Invoice As GInvoicing.GInvoice, ByRef NbInvoice As Short) As Boolean

        Dim SDTMP As New GBasic.GBDate
        Dim ED As Date

        Dim CCFollowUp As New GInvoicing.GCCFollowUp
        Dim Retour As Boolean

        Dim FindCCFollowup As Boolean
        Dim FindInvoice As Boolean

        FindInvoice = False

        Retour = True

        ' Counted in advance; the count is taken back at the end when no invoice is written.
        NbInvoice = NbInvoice + 1
        'recherche status du follow up 
        FindCCFollowup = GI.FindCCFollowup(GICBDI.Company.Code, ContractCustomer.CompanyCode, ContractCustomer.Code, GInvoicing.GDeclaration.EInvoiceType.EInvoice, CCFollowUp)

        ' Start date rules: no follow-up gives GDConfig.StartDate; a follow-up gives one second
        ' after the last invoice date (per group when grouping), or GDConfig.StartDate when that
        ' date is null. Example: last date 31 Jan 23:59:59 gives a start of 1 Feb 00:00:00.
        If FindCCFollowup = False Then
            SDTMP.Value = GD.GDConfig.StartDate.Value
        Else
            If ContractCustomer.InvoicingWithGroup.Value Then
                FindCCFollowup = CCFollowUp.FindLastInvoiceDate(Group, SDTMP)
                If FindCCFollowup = False Or SDTMP.DateIsNull Then
                    SDTMP.Value = GD.GDConfig.StartDate.Value
                Else
                    SDTMP.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Second, 1, SDTMP.Value)
                End If
            Else
                If CCFollowUp.LastInvoiceDate.DateIsNull = True Then
                    SDTMP.Value = GD.GDConfig.StartDate.Value
                Else
                    SDTMP.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Second, 1, CCFollowUp.LastInvoiceDate.Value)
                End If
            End If
        End If

        ' A caller start date later than the computed start would leave days uninvoiced, so the
        ' invoice is skipped in that case.
        If StartDate.DateIsNull = False Then
            If StartDate.Value > SDTMP.Value Then FindInvoice = True
        End If

        If FindInvoice = False Then
            Invoice.CompanyCode.Value = GICBDI.Company.Code.Value
            Invoice.StartDate.Value = SDTMP.Value
            ' Moves the end to the last second of EndDate's day: 15 Mar 00:00:00 becomes 16 Mar
            ' 00:00:00 and then 15 Mar 23:59:59, the value ValidateInvoice later stores.
            ED = EndDate.Value
            ED = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, ED)
            ED = DateAdd(Microsoft.VisualBasic.DateInterval.Second, -1, ED)
            Invoice.EndDate.Value = ED
            ' An empty or inverted period produces no invoice.
            If Invoice.StartDate.Value >= Invoice.EndDate.Value Then
                FindInvoice = True
            Else
                Invoice.Status = GInvoicing.GDeclaration.EInvoiceStatus.EProgress
                Invoice.CurrencyCode.Value = GD.MainCurrency.Code.Value

                If Group Is Nothing = False Then
                    Invoice.Group_CompanyCode.Value = Group.CompanyCode.Value
                    Invoice.Group_Type.Value = Group.GroupType_Code.Value
                    Invoice.Group_Code.Value = Group.Code.Value
                End If

                Invoice.ContractCustomer_CompanyCode.Value = ContractCustomer.CompanyCode.Value
                Invoice.ContractCustomer_Code.Value = ContractCustomer.Code.Value
                Invoice.InvoiceDate.Value = Inv.Value
                Invoice.MoreInfo.Value = False
                ' IType must be set before CalculateInvoice so that the call takes the
                ' CalculateInvoiceExceeding branch; WithPersist False keeps the details in memory
                ' only.
                Invoice.IType = GInvoicing.GDeclaration.EInvoiceType.ECreditInvoice

                Retour = CalculateInvoice(Invoice, False, True)
                FindInvoice = Not Retour

                ' Overwrites the amount that CalculateInvoiceExceeding left, without its
                ' ExtraDiscount and PartialPayment deductions, before the null-invoice checks.
                Invoice.InvoiceAmount.Value = Invoice.DetailAmount.Value - Invoice.SaleAmount.Value
                ' With no details nothing is written. A zero amount is written only if its case
                ' (all details cancelled, detail amount equal to sale amount, or all details free)
                ' has its bit set in GI.IConfig.NullInvoice; for example, with
                ' ENullInvoiceTypeAllCancelled set, a zero invoice whose details are all cancelled
                ' is kept.
                If Invoice.InvoiceDetails.Count = 0 Then
                    FindInvoice = True
                ElseIf Invoice.InvoiceAmount.Value = 0 Then
                    If Invoice.IsAllDetailCancelled() And ((GI.IConfig.NullInvoice And GInvoicing.GDeclaration.ENullInvoice.ENullInvoiceTypeAllCancelled) <> GInvoicing.GDeclaration.ENullInvoice.ENullInvoiceTypeAllCancelled) Then
                        FindInvoice = True
                    ElseIf (Invoice.DetailAmount.Value = Invoice.SaleAmount.Value) And ((GI.IConfig.NullInvoice And GInvoicing.GDeclaration.ENullInvoice.ENullInvoiceTypeAllSalePayment) <> GInvoicing.GDeclaration.ENullInvoice.ENullInvoiceTypeAllSalePayment) Then
                        FindInvoice = True
                    ElseIf (Invoice.NumberOfDetailFree = Invoice.InvoiceDetails.Count) And ((GI.IConfig.NullInvoice And GInvoicing.GDeclaration.ENullInvoice.ENullInvoiceTypeAllFree) <> GInvoicing.GDeclaration.ENullInvoice.ENullInvoiceTypeAllFree) Then
                        FindInvoice = True
                    End If
                End If

                ' Header first, then invoice, payment and information details; each write runs
                ' only if the previous one succeeded.
                If FindInvoice = False Then
                    Retour = Invoice.AddNew(True)
                    If Retour Then
                        Retour = Invoice.AddNewAllInvoiceDetail(True)
                    End If
                    If Retour Then
                        Retour = Invoice.AddNewAllPaymentDetail(True)
                    End If
                    If Retour Then
                        Retour = Invoice.AddNewAllInformationDetail(True)
                    End If
                End If
            End If
        End If

        ' Keeps NbInvoice equal to the number of invoices actually written.
        If FindInvoice = True Then NbInvoice = NbInvoice - 1

        AddNewInvoiceExceeding = Retour
    End Function

    ''' <summary>
    ''' Rebuilds a credit invoice from scratch: resets amounts and detail collections, deletes
    ''' stored details, recomputes the day details, loads customer totals and dates, optionally
    ''' writes the details, then derives the net amount.
    ''' </summary>
    Private Function CalculateInvoiceExceeding(ByRef Invoice As GInvoicing.GInvoice, ByRef WithPersist As Boolean) As Boolean

        Dim TotalAmount As New GBasic.GBDouble
        Dim Retour As Boolean
        Retour = True
        ' Resetting is required because CalculateInvoiceDetail adds into DetailAmount and
        ' TaxAmount instead of assigning them.
        Invoice.InvoiceAmount.Value = 0
        Invoice.DetailAmount.Value = 0
        Invoice.SalePayDetailAmount.Value = 0
        Invoice.TermPayDetailAmount.Value = 0
        Invoice.InvoiceAmountTotal.Value = 0
        Invoice.TaxAmount.Value = 0
        Invoice.PaymentAmountTotal.Value = 0
        'Suppression des details de la facture
        Invoice.InvoiceDetails = New GInvoicing.GCollectionGInvoiceDetail
        Invoice.SalePaymentDetails = New GInvoicing.GCollectionGSalePaymentDetail
        Invoice.TermPaymentDetails = New GInvoicing.GCollectionGSalePaymentDetail

        Retour = Invoice.DeleteAllDetail(True)
        ' The detail rebuild runs only after the stored details were deleted successfully.
        If Retour Then Retour = CalculateInvoiceDetail(Invoice)
        If Retour Then
            ' TotalAmount is reused as the output of both total lookups, so each value is copied
            ' right after its call.
            Retour = GI.GetInvoiceTotal(ContractCustomer, TotalAmount)
            Invoice.InvoiceAmountTotal.Value = TotalAmount.Value
        End If

        If Retour Then
            Retour = GI.GetPaymentTotal(ContractCustomer, TotalAmount)
            Invoice.PaymentAmountTotal.Value = TotalAmount.Value
        End If

        If Retour Then
            Retour = Invoice.CalculatePaymentDate()
            ' Only the payment-date result affects Retour; the invoice-date call's result is
            ' ignored.
            Call Invoice.CalculateInvoiceDate()
        End If

        If WithPersist And Retour Then
            Retour = Invoice.AddNewAllInvoiceDetail(True)
            If Retour Then Retour = Invoice.AddNewAllPaymentDetail(True)
        End If

        ' These lines run whatever Retour is. Example: DetailAmount 120, SaleAmount 0,
        ' ExtraDiscount 10 and PartialPayment 20 give 90 before RoundAmount.
        Invoice.InvoiceAmount.Value = Invoice.DetailAmount.Value - Invoice.SaleAmount.Value
        'ajout de verif
        Invoice.InvoiceAmount.Value = Invoice.InvoiceAmount.Value - Invoice.ExtraDiscount.Value
        Invoice.InvoiceAmount.Value = Invoice.InvoiceAmount.Value - Invoice.PartialPayment.Value
        Invoice.RoundAmount()
        CalculateInvoiceExceeding = Retour

    End Function

    ''' <summary>
    ''' Builds one detail per day in the invoice period from zero-amount sales, then prices each
    ''' day, removes already-invoiced and allowed quantities, sets the tax rate and accumulates the
    ''' detail and tax totals on the invoice.
    ''' </summary>
    Private Function CalculateInvoiceDetail(ByRef Invoice As GInvoicing.GInvoice) As Boolean
        Dim MinUnit As GBasic.GBDouble
        Dim Retour As Boolean
        Dim TCMinUnit As New GBasic.GCollectionGBDouble
        Dim TCGroup As New GBasic.GCollectionGBString
        Dim SSQL As String

        Dim MDBRSTmp As GBasic.GMDBResultSet
        Dim MDBRSTmp2 As GBasic.GMDBResultSet

        Dim InvoiceDetail As GInvoicing.GInvoiceDetail
        Dim AlInvoicing As GInvoicing.GInvoiceDetail
        Dim CurrentDate As New GBasic.GBDate
        Dim ID As String

        Dim Nb As New GBasic.GBDouble
        Dim Rank As Short

        Dim DFMinUnit As Double

        Dim DFL1 As GBasic.GBDouble
        Dim TicketCode As GBasic.GBString
        Dim PriceGroup As New GData.GPriceGroup
        Dim Ticket As New GData.GTicket
        Dim Price As New GBasic.GBDouble
        Dim TaxRate As New GBasic.GBDouble
        Dim Company As New GData.GCompany
        Dim DSS As String
        Dim IDTmp As String
        Dim AlreadyInvoicing As New GInvoicing.GCollectionGInvoiceDetail
        Dim FindPrice As Boolean

        Dim GCTaxRate As New GBasic.GGenericCollection(Of Double)
        Dim DFTaxRate As Double

        DSS = ""
        Retour = True
        ' Labels are reloaded on each call and kept in the fields for the label lines below.
        SSLabel1 = MMessage.FindMessage(GInvoicing.GDeclaration.EMessage.EError, ELabel.ESlabel1)
        SSLabel2 = MMessage.FindMessage(GInvoicing.GDeclaration.EMessage.EError, ELabel.ESlabel2)
        SSLabel3 = MMessage.FindMessage(GInvoicing.GDeclaration.EMessage.EError, ELabel.ESlabel3)

        Rank = 0
        ' Company, price group and ticket are looked up in a chain, each only if the previous one
        ' succeeded; every day is priced with the contract's ticket, whatever ticket was sold.
        Retour = GD.FindCompany(ContractCustomer.CompanyCode, Company)
        If Retour Then Retour = GD.FindPriceGroup(Company.Code, Company.PriceGroup_Code, PriceGroup)
        If Retour Then Retour = GD.FindTicket(Company.Code, Contract.Ticket_Code, Contract.Ticket_minunit.Value, Ticket)

        ' Already-invoiced quantities are loaded first so the pricing loop can subtract them.
        If Retour Then Retour = GenerateAlreadyInvoicing(AlreadyInvoicing)

        If Retour Then
            ' Maps ticket code plus min unit to the number of days in its unit, only for units
            ' counted in days with a nonzero count; Trim removes the leading space Str puts before
            ' positive numbers.
            SSQL = " SELECT Ticket.Code,MinUnit,NumberOfRefUnit "
            SSQL = SSQL & " FROM Ticket,Unit "
            SSQL = SSQL & " WHERE Ticket.CompanyCode" & GICBDI.Company.Code.VBtoSQLEgal
            SSQL = SSQL & " AND Ticket.CompanyCode=Unit.CompanyCode "
            SSQL = SSQL & " AND Ticket.Unit_Code=Unit.Code "
            SSQL = SSQL & " AND Unit.RefUnit= " & GData.GDeclaration.TRef.ENumberOfDay
            SSQL = SSQL & " AND Unit.NumberOfRefUnit<>0 "

            Retour = GD.ExecuteQueryWithResultNoNbr(SSQL, MDBRSTmp)
            Do While MDBRSTmp.EOF = False
                DFL1 = New GBasic.GBDouble
                DFL1.Value = MDBRSTmp.rdoColumns("NumberOfRefUnit").Value
                Call TCMinUnit.Add(DFL1, Trim(MDBRSTmp.rdoColumns("Code").Value) & Trim(Str(MDBRSTmp.rdoColumns("MinUnit").Value)), Nothing, Nothing)
                Call MDBRSTmp.MoveNext()
            Loop

            ' When grouping, maps ticket code plus min unit to the group code, limited to the
            ' invoice's own group, so tickets of other groups find no entry below.
            If ContractCustomer.InvoicingWithGroup.Value Then
                SSQL = " SELECT Group_Code,Ticket_Code,Ticket_MinUnit "
                SSQL = SSQL & " FROM GroupTicket "
                SSQL = SSQL & " WHERE CompanyCode" & GICBDI.Company.Code.VBtoSQLEgal
                SSQL = SSQL & " AND Group_Type" & GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGroupe).VBtoSQLEgal
                SSQL = SSQL & " AND Group_Code " & Invoice.Group_Code.VBtoSQLEgal

                Retour = GD.ExecuteQueryWithResultNoNbr(SSQL, MDBRSTmp)
                Do While MDBRSTmp.EOF = False
                    TicketCode = New GBasic.GBString
                    TicketCode.SQLToVB(MDBRSTmp.rdoColumns("Group_Code").Value)
                    Call TCGroup.Add(TicketCode, Trim(MDBRSTmp.rdoColumns("Ticket_Code").Value) & Trim(Str(MDBRSTmp.rdoColumns("Ticket_MinUnit").Value)), Nothing, Nothing)
                    Call MDBRSTmp.MoveNext()
                Loop
            End If
            ' Zero-amount sales of this customer, summed per validity start date and ticket; each
            ' row carries QTE and the usage count.
            SSQL = " SELECT S.StartValidityDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit,S.TicketUsage, SUM(S.TicketQuantity) as QTE "
            SSQL = SSQL & " FROM SaleOperation AS S  "
            SSQL = SSQL & " WHERE S.ContractCustomerCode" & ContractCustomer.Code.VBtoSQLEgal
            SSQL = SSQL & " AND S.TicketCompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            SSQL = SSQL & " AND S.Amount = 0 "
            SSQL = SSQL & " GROUP BY S.StartValidityDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit,S.TicketUsage "

            Retour = GA.ExecuteQueryWithResultNoNbr(SSQL, MDBRSTmp2)
            ' Rank numbers new details in creation order, starting at 1.
            Rank = 1
            Do While MDBRSTmp2.EOF = False
                ' DSS is the group code found for the row's ticket when grouping, otherwise it is
                ' left empty; the row is used only when DSS equals the invoice's group code.
                If ContractCustomer.InvoicingWithGroup.Value Then
                    TicketCode = TCGroup.FindItem(Trim(MDBRSTmp2.rdoColumns("TicketCode").Value) & Trim(Str(MDBRSTmp2.rdoColumns("TicketMinUnit").Value)))
                    If TicketCode Is Nothing Then
                        DSS = ""
                    Else
                        DSS = TicketCode.Value
                    End If
                Else
                    DSS = ""
                End If

                If DSS = Invoice.Group_Code.Value Then
                    CurrentDate.Value = MDBRSTmp2.rdoColumns("StartValidityDate").Value
                    ' Sales whose validity starts after the invoice end contribute nothing.
                    If CurrentDate.IsInfOrEgalTo(Invoice.EndDate) Then
                        MinUnit = TCMinUnit.FindItem(Trim(MDBRSTmp2.rdoColumns("TicketCode").Value) & Trim(MDBRSTmp2.rdoColumns("TicketMinUnit").Value))
                        If MinUnit Is Nothing = False Then
                            ' Nb is the number of days the sale covers: a 7-day unit used twice
                            ' gives 14. The loop walks them from the validity start and stops
                            ' after Nb days or once past the invoice end.
                            Nb.Value = MinUnit.Value * CDbl(MDBRSTmp2.rdoColumns("TicketUsage").Value)
                            Do
                                ' Days before the invoice start still count down Nb but create no
                                ' detail.
                                If CurrentDate.IsSupOrEgalTo(Invoice.StartDate) Then
                                    ' Key is the DB date string plus the trimmed group code, the
                                    ' same key the new detail is added under below, so later rows
                                    ' for the same day reuse it.
                                    ID = CurrentDate.DateFormatStringDB
                                    ID = ID & Trim(Invoice.Group_Code.Value)
                                    InvoiceDetail = Invoice.InvoiceDetails.FindItem(ID)
                                    If InvoiceDetail Is Nothing Then
                                        InvoiceDetail = New GInvoicing.GInvoiceDetail()
                                        InvoiceDetail.IDType = GInvoicing.GDeclaration.EInvoiceDetailType.EInvoice
                                        InvoiceDetail.OperationDate.Value = CurrentDate.Value
                                        InvoiceDetail.AccountingDate.Value = CurrentDate.Value
                                        InvoiceDetail.CompanyCode.Value = Invoice.CompanyCode.Value
                                        InvoiceDetail.Invoice_Code.Value = Invoice.Code.Value
                                        InvoiceDetail.Reference.Value = CurrentDate.Value.Day & "/" & CurrentDate.Value.Month
                                        InvoiceDetail.Num = Rank
                                        Rank = Rank + 1
                                        Call Invoice.InvoiceDetails.Add(InvoiceDetail, InvoiceDetail.OperationDate.DateFormatStringDB & Trim(Invoice.Group_Code.Value), Nothing, Nothing)
                                    End If
                                    ' The whole row quantity is added to every covered day: 3
                                    ' tickets over 14 days add 3 to each of the 14 details.
                                    InvoiceDetail.Quantity.Value = InvoiceDetail.Quantity.Value + CInt(MDBRSTmp2.rdoColumns("QTE").Value)
                                End If
                                Nb.Value = Nb.Value - 1
                                CurrentDate.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, CurrentDate.Value)
                            Loop Until (Nb.Value = 0 Or CurrentDate.IsSupTo(Invoice.EndDate))
                        End If
                    End If
                End If
                Call MDBRSTmp2.MoveNext()
            Loop

            ' Rank is reused as the loop index here; detail numbers were already assigned above.
            For Rank = 1 To Invoice.InvoiceDetails.Count
                InvoiceDetail = Invoice.InvoiceDetails.Item(Rank)
                ' A day with no price found is priced at 0.
                FindPrice = PriceGroup.FindPriceWithDate(Ticket, Ticket.MinUnit, GD.MainCurrency.Code, InvoiceDetail.OperationDate, Price, False)
                If Not FindPrice Then Price.Value = 0
                ' The lookup key has to match the keys built in GenerateAlreadyInvoicing: the
                ' display date string, followed by the group code when grouping.
                If ContractCustomer.InvoicingWithGroup.Value = False Then
                    AlInvoicing = AlreadyInvoicing.FindItem(InvoiceDetail.OperationDate.DateFormatString)
                Else
                    IDTmp = InvoiceDetail.OperationDate.DateFormatString & Invoice.Group_Code.Value
                    AlInvoicing = AlreadyInvoicing.FindItem(IDTmp)
                End If
                ' Saturday of a six-day contract: the full quantity less any already-invoiced
                ' quantity is charged, with no allowance.
                If Contract.SixDays.Value And Weekday(InvoiceDetail.OperationDate.Value) = vbSaturday Then
                    If AlInvoicing Is Nothing = False Then InvoiceDetail.Quantity.Value = InvoiceDetail.Quantity.Value - AlInvoicing.Quantity.Value
                    InvoiceDetail.Amount.Value = InvoiceDetail.Quantity.Value * Price.Value
                    InvoiceDetail.Label.Value = Trim(Str(InvoiceDetail.Quantity.Value)) & " " & SSLabel1 & " " & Trim(Str(InvoiceDetail.Quantity.Value)) & " " & SSLabel2
                Else
                    ' Only quantity above NumberOfDay is charged. Example: quantity 12, allowance
                    ' 10, nothing invoiced yet gives amount 2 times price, a label with 12 and 2,
                    ' and a quantity of 2; with 1 already invoiced the quantity becomes 1.
                    If ((InvoiceDetail.Quantity.Value - Contract.NumberOfDay) > 0) Then
                        If AlInvoicing Is Nothing = False Then
                            InvoiceDetail.Quantity.Value = InvoiceDetail.Quantity.Value - (AlInvoicing.Quantity.Value + Contract.NumberOfDay)
                            InvoiceDetail.Amount.Value = InvoiceDetail.Quantity.Value * Price.Value
                            InvoiceDetail.Label.Value = Trim(Str(InvoiceDetail.Quantity.Value)) & " " & SSLabel1 & " " & Trim(Str(InvoiceDetail.Quantity.Value)) & " " & SSLabel2
                        Else
                            InvoiceDetail.Amount.Value = (InvoiceDetail.Quantity.Value - Contract.NumberOfDay) * Price.Value
                            InvoiceDetail.Label.Value = Trim(Str(InvoiceDetail.Quantity.Value)) & " " & SSLabel1 & " " & Trim(Str(InvoiceDetail.Quantity.Value - Contract.NumberOfDay)) & " " & SSLabel2
                            ' Quantity is reduced after amount and label are built, so both still
                            ' use the original quantity.
                            InvoiceDetail.Quantity.Value = InvoiceDetail.Quantity.Value - Contract.NumberOfDay
                        End If
                    Else
                        ' At or below the allowance the day is kept with zero quantity and amount
                        ' and the SSLabel3 text.
                        InvoiceDetail.Amount.Value = 0
                        InvoiceDetail.Label.Value = Trim(Str(InvoiceDetail.Quantity.Value)) & " " & SSLabel1 & " 0 " & SSLabel3
                        InvoiceDetail.Quantity.Value = 0
                    End If
                End If
                InvoiceDetail.UnitPrice.Value = Price.Value
                ' The amount is rounded to currency format before it feeds the tax and the invoice
                ' total.
                InvoiceDetail.Amount.Value = GD.MainCurrency.FormatCurrWithPointDouble(InvoiceDetail.Amount.Value)

                ' Retour takes the lookup result for each detail in turn.
                Retour = GD.FindTaxRate(Invoice.CompanyCode, Ticket.TaxCode, InvoiceDetail.OperationDate, TaxRate)
                InvoiceDetail.TaxRate.Value = TaxRate.Value

                ' The amount is treated as tax-inclusive: amount 120 at rate 20 gives a net of 100
                ' and tax of 20.
                DFMinUnit = (100 * InvoiceDetail.Amount.Value) / (100 + InvoiceDetail.TaxRate.Value)
                MinUnit = New GBasic.GBDouble
                MinUnit.Value = DFMinUnit * (InvoiceDetail.TaxRate.Value * 0.01)

                ' Tax is summed per rate, keyed by the rate's text; an existing sum is removed and
                ' added back with the new value.
                If GCTaxRate.ExistItem(InvoiceDetail.TaxRate.Value.ToString) Then
                    DFTaxRate = GCTaxRate.FindItem(InvoiceDetail.TaxRate.Value.ToString)
                    DFTaxRate = DFTaxRate + MinUnit.Value
                    Call GCTaxRate.Remove(InvoiceDetail.TaxRate.Value.ToString)
                    Call GCTaxRate.Add(DFTaxRate, InvoiceDetail.TaxRate.Value.ToString, Nothing, Nothing)
                Else
                    Call GCTaxRate.Add(MinUnit.Value, InvoiceDetail.TaxRate.Value.ToString, Nothing, Nothing)
                End If

                Invoice.DetailAmount.Value = Invoice.DetailAmount.Value + InvoiceDetail.Amount.Value
            Next

            'arrondi du total des tva
            For Each DFTaxRate In GCTaxRate
                Invoice.TaxAmount.Value = Invoice.TaxAmount.Value + GD.MainCurrency.RoundCurrencyPrecision(DFTaxRate)
            Next
        End If

        CalculateInvoiceDetail = Retour

    End Function

    ''' <summary>
    ''' Adds into the DTurnOver figures and DTurnOverDetails over the full span of every sale row,
    ''' with no invoice period. Each day is priced with the same allowance rules as the credit
    ''' details, and already-invoiced quantities are valued separately instead of being subtracted.
    ''' </summary>
    Private Function GenerateDTurnOver() As Boolean
        Dim MinUnit As GBasic.GBDouble
        Dim Retour As Boolean
        Dim TCMinUnit As New GBasic.GCollectionGBDouble
        Dim AlInvoicing As New GInvoicing.GCollectionGInvoiceDetail
        Dim SSQL As String
        Dim MDBRSTmp As GBasic.GMDBResultSet
        Dim MDBRSTmp2 As GBasic.GMDBResultSet
        Dim Detail As GTurnOverDetail
        Dim AlDetail As GInvoicing.GInvoiceDetail
        Dim CurrentDate As New GBasic.GBDate
        Dim ID As String
        Dim Nb As New GBasic.GBDouble
        Dim Q_S As Double
        Dim Rank As Short
        Dim TCGroup As GBasic.GCollectionGBString
        Dim GroupCode As New GBasic.GBString
        Dim InGroup As Boolean

        Dim DFL1 As New GBasic.GBDouble
        Dim PriceGroup As New GData.GPriceGroup
        Dim Ticket As New GData.GTicket
        Dim Price As New GBasic.GBDouble
        Dim Company As New GData.GCompany
        Dim FindPrice As Boolean

        Retour = True

        Retour = GD.FindCompany(ContractCustomer.CompanyCode, Company)
        If Retour Then Retour = GD.FindPriceGroup(Company.Code, Company.PriceGroup_Code, PriceGroup)
        If Retour Then Retour = GD.FindTicket(Company.Code, Contract.Ticket_Code, Contract.Ticket_minunit.Value, Ticket)
        ' Already-invoiced quantities are needed below for the AmountInvoice of each day.
        If Retour Then Retour = GenerateAlreadyInvoicing(AlInvoicing)

        If Retour Then
            SSQL = " SELECT Ticket.Code,MinUnit,NumberOfRefUnit "
            SSQL = SSQL & " FROM Ticket,Unit "
            SSQL = SSQL & " WHERE Ticket.CompanyCode" & GICBDI.Company.Code.VBtoSQLEgal
            SSQL = SSQL & " AND Ticket.CompanyCode=Unit.CompanyCode "
            SSQL = SSQL & " AND Ticket.Unit_Code=Unit.Code "
            SSQL = SSQL & " AND Unit.RefUnit= " & GData.GDeclaration.TRef.ENumberOfDay
            SSQL = SSQL & " AND Unit.NumberOfRefUnit<>0 "

            Retour = GD.ExecuteQueryWithResultNoNbr(SSQL, MDBRSTmp)
            Do While MDBRSTmp.EOF = False
                DFL1 = New GBasic.GBDouble
                DFL1.Value = MDBRSTmp.rdoColumns("NumberOfRefUnit").Value
                TCMinUnit.Add(DFL1, Trim(MDBRSTmp.rdoColumns("Code").Value) & Trim(Str(MDBRSTmp.rdoColumns("MinUnit").Value)), Nothing, Nothing)
                Call MDBRSTmp.MoveNext()
            Loop

            ' Without grouping, days are keyed by date alone and every sale row counts.
            If ContractCustomer.InvoicingWithGroup.Value = False Then
                SSQL = " SELECT S.StartValidityDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit,S.TicketUsage, SUM(S.TicketQuantity) as QTE "
                SSQL = SSQL & " FROM SaleOperation AS S "
                SSQL = SSQL & " WHERE S.ContractCustomerCode" & ContractCustomer.Code.VBtoSQLEgal
                SSQL = SSQL & " AND S.TicketCompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
                SSQL = SSQL & " AND S.Amount = 0 "
                SSQL = SSQL & " GROUP BY S.StartValidityDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit,S.TicketUsage "

                Retour = GA.ExecuteQueryWithResultNoNbr(SSQL, MDBRSTmp2)

                Do While MDBRSTmp2.EOF = False
                    CurrentDate.Value = MDBRSTmp2.rdoColumns("StartValidityDate").Value
                    MinUnit = TCMinUnit.FindItem(Trim(MDBRSTmp2.rdoColumns("TicketCode").Value) & Trim(MDBRSTmp2.rdoColumns("TicketMinUnit").Value))
                    If MinUnit Is Nothing = False Then
                        Nb.Value = MinUnit.Value * CDbl(MDBRSTmp2.rdoColumns("TicketUsage").Value)
                        ' Unlike the invoice calculation, all Nb days are recorded, with no start
                        ' or end bound.
                        Do
                            ID = CurrentDate.DateFormatStringDB
                            Detail = DTurnOverDetails.FindItem(ID)
                            If Detail Is Nothing Then
                                Detail = New GTurnOverDetail()
                                Detail.OpDate.Value = CurrentDate.Value
                                Call DTurnOverDetails.Add(Detail, Detail.OpDate.DateFormatStringDB, Nothing, Nothing)
                            End If
                            Detail.Quantity = Detail.Quantity + CInt(MDBRSTmp2.rdoColumns("QTE").Value)
                            Nb.Value = Nb.Value - 1
                            CurrentDate.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, CurrentDate.Value)
                        Loop Until Nb.Value = 0
                    End If
                    Call MDBRSTmp2.MoveNext()
                Loop
                For Rank = 1 To DTurnOverDetails.Count
                    Detail = DTurnOverDetails.Item(Rank)
                    FindPrice = PriceGroup.FindPriceWithDate(Ticket, Ticket.MinUnit, GD.MainCurrency.Code, Detail.OpDate, Price, False)
                    If Not FindPrice Then Price.Value = 0
                    ' Same pricing as CalculateInvoiceDetail, but the quantity is not reduced by
                    ' what was already invoiced.
                    If (Contract.SixDays.Value) And (Weekday(Detail.OpDate.Value) = vbSaturday) Then
                        Detail.Amount.Value = Detail.Quantity * Price.Value
                    ElseIf (Detail.Quantity - Contract.NumberOfDay > 0) Then
                        Detail.Amount.Value = (Detail.Quantity - Contract.NumberOfDay) * Price.Value
                    Else
                        Detail.Amount.Value = 0
                    End If
                    DTurnOver.Value = DTurnOver.Value + Detail.Amount.Value

                    ' Now includes the time of day, so the current day counts as soon as its
                    ' midnight has passed.
                    If Detail.OpDate.Value <= Now Then
                        DTurnOverNow.Value = DTurnOverNow.Value + Detail.Amount.Value
                    End If

                    AlDetail = AlInvoicing.FindItem(Detail.OpDate.DateFormatString)
                    If AlDetail Is Nothing Then
                        Detail.AmountInvoice.Value = 0
                    Else
                        ' Invoiced value uses the stored quantity and unit price of the validated
                        ' credit details for that date.
                        Detail.AmountInvoice.Value = AlDetail.Quantity.Value * AlDetail.UnitPrice.Value
                    End If
                    DTurnOverInvoice.Value = DTurnOverInvoice.Value + Detail.AmountInvoice.Value
                    If Detail.OpDate.Value <= Now Then
                        DTurnOverInvoiceNow.Value = DTurnOverInvoiceNow.Value + Detail.AmountInvoice.Value
                    End If

                Next
            Else
                ' Keys are ticket code plus min unit, matching the lookup below; a ticket with no
                ' entry leaves the row out.
                TCGroup = GI.MakeGroupTicketCollection(Me.ContractCustomer)
                SSQL = " SELECT S.StartValidityDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit,S.TicketUsage, SUM(S.TicketQuantity) as QTE "
                SSQL = SSQL & " FROM SaleOperation AS S "
                SSQL = SSQL & " WHERE S.ContractCustomerCode" & ContractCustomer.Code.VBtoSQLEgal
                SSQL = SSQL & " AND S.TicketCompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
                SSQL = SSQL & " AND S.Amount = 0 "
                SSQL = SSQL & " GROUP BY S.StartValidityDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit,S.TicketUsage "

                Retour = GA.ExecuteQueryWithResultNoNbr(SSQL, MDBRSTmp2)

                Do While MDBRSTmp2.EOF = False
                    ' This branch runs only when grouping, so the group test always applies and
                    ' GroupCode is set before it is used in the key.
                    InGroup = True
                    If ContractCustomer.InvoicingWithGroup.Value Then
                        GroupCode = TCGroup.FindItem(Trim(MDBRSTmp2.rdoColumns("TicketCode").Value) & Trim(Str(MDBRSTmp2.rdoColumns("TicketMinUnit").Value)))
                        InGroup = GroupCode Is Nothing = False
                    End If

                    If InGroup Then
                        CurrentDate.Value = MDBRSTmp2.rdoColumns("StartValidityDate").Value
                        MinUnit = TCMinUnit.FindItem(Trim(MDBRSTmp2.rdoColumns("TicketCode").Value) & Trim(MDBRSTmp2.rdoColumns("TicketMinUnit").Value))
                        If MinUnit Is Nothing = False Then
                            Nb.Value = MinUnit.Value * CDbl(MDBRSTmp2.rdoColumns("TicketUsage").Value)
                            Do
                                ' Days are kept apart per group, so one date can produce one line
                                ' per group.
                                ID = CurrentDate.DateFormatStringDB & GroupCode.Value
                                Detail = DTurnOverDetails.FindItem(ID)
                                If Detail Is Nothing Then
                                    Detail = New GTurnOverDetail()
                                    Detail.OpDate.Value = CurrentDate.Value
                                    Detail.Group_Code.Value = Trim(GroupCode.Value)
                                    Call DTurnOverDetails.Add(Detail, Detail.OpDate.DateFormatStringDB & Detail.Group_Code.Value, Nothing, Nothing)
                                End If
                                Detail.Quantity = Detail.Quantity + CInt(MDBRSTmp2.rdoColumns("QTE").Value)
                                Nb.Value = Nb.Value - 1
                                CurrentDate.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, CurrentDate.Value)
                            Loop Until Nb.Value = 0
                        End If
                    End If
                    Call MDBRSTmp2.MoveNext()
                Loop
                For Rank = 1 To DTurnOverDetails.Count
                    Detail = DTurnOverDetails.Item(Rank)
                    FindPrice = PriceGroup.FindPriceWithDate(Ticket, Ticket.MinUnit, GD.MainCurrency.Code, Detail.OpDate, Price, False)
                    If Not FindPrice Then Price.Value = 0
                    If Contract.SixDays.Value And Weekday(Detail.OpDate.Value) = vbSaturday Then
                        Detail.Amount.Value = Detail.Quantity * Price.Value
                    ElseIf (Detail.Quantity - Contract.NumberOfDay > 0) Then
                        Detail.Amount.Value = (Detail.Quantity - Contract.NumberOfDay) * Price.Value
                    Else
                        Detail.Amount.Value = 0
                    End If
                    DTurnOver.Value = DTurnOver.Value + Detail.Amount.Value
                    If Detail.OpDate.Value <= Now Then
                        DTurnOverNow.Value = DTurnOverNow.Value + Detail.Amount.Value
                    End If

                    ' The key uses the trimmed group code stored on the detail, as
                    ' GenerateAlreadyInvoicing appends it trimmed.
                    AlDetail = AlInvoicing.FindItem(Detail.OpDate.DateFormatString & Detail.Group_Code.Value)
                    If AlDetail Is Nothing Then
                        Detail.AmountInvoice.Value = 0
                    Else
                        Detail.AmountInvoice.Value = AlDetail.Quantity.Value * AlDetail.UnitPrice.Value
                    End If
                    DTurnOverInvoice.Value = DTurnOverInvoice.Value + Detail.AmountInvoice.Value
                    If Detail.OpDate.Value <= Now Then
                        DTurnOverInvoiceNow.Value = DTurnOverInvoiceNow.Value + Detail.AmountInvoice.Value
                    End If
                Next
            End If

            ' Conversion runs only when GD.SecondCurrency exists; Retour then takes its result.
            If GD.SecondCurrency Is Nothing = False Then
                Retour = GD.MainCurrency.Convert(DTurnOver.Value, GD.SecondCurrency, Q_S)
                DTurnOverEUR.Value = Q_S
            End If
        End If
        GenerateDTurnOver = Retour
    End Function


    ''' <summary>
    ''' Adds no extra details and always reports success.
    ''' </summary>
    Public Overrides Function CalculateMoreInvoiceDetail(ByRef Invoice As GInvoicing.GInvoice, ByRef n As Short) As Boolean
        CalculateMoreInvoiceDetail = True
    End Function

    ''' <summary>
    ''' Loads validated credit invoice details of this customer into Tmps, with quantities summed
    ''' per operation date, accounting date and unit price, plus group code when grouping.
    ''' </summary>
    Private Function GenerateAlreadyInvoicing(ByRef Tmps As GInvoicing.GCollectionGInvoiceDetail) As Boolean
        Dim SSQL As String
        Dim MDBRS As GBasic.GMDBResultSet
        Dim Detail As GInvoicing.GInvoiceDetail
        Dim Retour As Boolean

        Retour = True

        If ContractCustomer.InvoicingWithGroup.Value = False Then
            SSQL = " SELECT AccountingDate,OperationDate,SUM(Quantity) AS QTE ,UnitPrice "
            SSQL = SSQL & " FROM InvoiceDetail as ID, Invoice as I "
            SSQL = SSQL & " WHERE ID.CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            SSQL = SSQL & " AND ID.CompanyCode=I.CompanyCode "
            SSQL = SSQL & " AND ID.Invoice_Code=I.Code "
            SSQL = SSQL & " AND I.ContractCustomer_CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            SSQL = SSQL & " AND I.ContractCustomer_Code" & ContractCustomer.Code.VBtoSQLEgal
            SSQL = SSQL & " AND I.Status = " & GInvoicing.GDeclaration.EInvoiceStatus.EValidate
            SSQL = SSQL & " AND I.IType = " & GInvoicing.GDeclaration.EInvoiceType.ECreditInvoice
            SSQL = SSQL & " Group By OperationDate,AccountingDate,UnitPrice "
        Else
            SSQL = " SELECT AccountingDate,OperationDate,Group_Code,UnitPrice,SUM(Quantity) AS QTE "
            SSQL = SSQL & " FROM InvoiceDetail AS ID, Invoice AS I "
            SSQL = SSQL & " WHERE ID.CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            SSQL = SSQL & " AND ID.CompanyCode=I.CompanyCode "
            SSQL = SSQL & " AND ID.Invoice_Code=I.Code "
            SSQL = SSQL & " AND I.ContractCustomer_CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            SSQL = SSQL & " AND I.ContractCustomer_Code" & ContractCustomer.Code.VBtoSQLEgal
            SSQL = SSQL & " AND I.Status = " & GInvoicing.GDeclaration.EInvoiceStatus.EValidate
            SSQL = SSQL & " AND I.IType = " & GInvoicing.GDeclaration.EInvoiceType.ECreditInvoice
            SSQL = SSQL & " Group By OperationDate,AccountingDate,Group_Code,UnitPrice "
        End If
        ' Retour is the query result; rows are read whatever it is.
        Retour = GI.ExecuteQueryWithResultNoNbr(SSQL, MDBRS)

        Do While MDBRS.EOF = False
            Detail = New GInvoicing.GInvoiceDetail
            Detail.OperationDate.Value = MDBRS.rdoColumns("OperationDate").Value
            Detail.AccountingDate.Value = MDBRS.rdoColumns("AccountingDate").Value
            Detail.Quantity.Value = MDBRS.rdoColumns("QTE").Value
            Detail.UnitPrice.Value = MDBRS.rdoColumns("UnitPrice").Value
            If ContractCustomer.InvoicingWithGroup.Value Then
                ' Keys are the display date string, followed by the trimmed group code when
                ' grouping; the callers build their lookup keys the same way.
                Call Tmps.Add(Detail, Detail.OperationDate.DateFormatString & Trim(MDBRS.rdoColumns("Group_Code").Value), Nothing, Nothing)
            Else
                Call Tmps.Add(Detail, Detail.OperationDate.DateFormatString, Nothing, Nothing)
            End If
            Call MDBRS.MoveNext()
        Loop

        GenerateAlreadyInvoicing = Retour
    End Function

    ''' <summary>
    ''' Validates the invoice, then records its end date as the customer's last invoice date, unless
    ''' the lookup finds an EInvoice-type invoice for the customer, in which case the follow-up
    ''' record is left unchanged.
    ''' </summary>
    Public Overrides Function ValidateInvoice(ByRef Invoice As GInvoicing.GInvoice, ByRef GCommit As Boolean) As Boolean
        Dim CCF As GInvoicing.GCCFollowUp
        Dim Retour As Boolean

        Retour = True

        Retour = Invoice.Validate(GCommit)
        If Retour = False Then
            ValidateInvoice = False
            Exit Function
        End If
        Dim Inv As New GInvoicing.GInvoice
        ' Nothing is passed as the group, and success is returned without touching the follow-up
        ' record.
        If GI.FindInvoiceWithContractCustomer(Invoice.ContractCustomer_CompanyCode, Invoice.ContractCustomer_Code, Nothing, GInvoicing.GDeclaration.EInvoiceType.EInvoice, Inv) = True Then
            ValidateInvoice = True
            Exit Function
        End If

        CCF = New GInvoicing.GCCFollowUp
        Retour = GI.FindCCFollowup(Invoice.CompanyCode, Invoice.ContractCustomer_CompanyCode, Invoice.ContractCustomer_Code, GInvoicing.GDeclaration.EInvoiceType.EInvoice, CCF)
        ' With no follow-up record yet, one is created with the invoice's keys before the date is
        ' set.
        If Retour = False Then
            CCF.CompanyCode.Value = Invoice.CompanyCode.Value
            CCF.ContractCustomerCode.Value = Invoice.ContractCustomer_Code.Value
            CCF.ContractCustomerCompanyCode.Value = Invoice.ContractCustomer_CompanyCode.Value
            CCF.IType = GInvoicing.GDeclaration.EInvoiceType.EInvoice
            Retour = CCF.AddNew(GCommit)
        End If
        If Retour Then
            ' This end date is the last second of the invoiced day (see AddNewInvoiceExceeding),
            ' so the next credit invoice starts at the following midnight.
            CCF.LastInvoiceDate.Value = Invoice.EndDate.Value
            Retour = CCF.Update(GCommit)
        End If
        ValidateInvoice = Retour
    End Function

#End Region

#Region "Report"
    ''' <summary>
    ''' Zeroes this class's figures and the turnover, payment and rest figures it inherits; it has
    ''' to run after New has created the GBDouble fields, or the assignments would hit Nothing.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        DTurnOver.Value = 0
        DTurnOverEUR.Value = 0
        DTurnOverInvoice.Value = 0
        DTurnOverInvoiceNow.Value = 0
        DTurnOverNow.Value = 0

        TurnOver.Value = 0
        TurnOverEUR.Value = 0
        SalePayment.Value = 0
        SalePaymentEUR.Value = 0

        TurnOverInvoice.Value = 0
        SalePaymentInvoice.Value = 0

        InvoiceRest.Value = 0
        InvoiceRestNow.Value = 0
        InvoiceRestEUR.Value = 0
        TermPayment.Value = 0
        TermPaymentEUR.Value = 0
    End Sub

    ''' <summary>
    ''' Creates the contract, the detail collection and the amount holders before
    ''' Class_Initialize_Renamed sets their values.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Contract = New GDCBedDay.GContract
        DTurnOverDetails = New GCollectionGTurnOverDetail
        DTurnOver = New GBasic.GBDouble
        DTurnOverNow = New GBasic.GBDouble
        DTurnOverInvoice = New GBasic.GBDouble
        DTurnOverInvoiceNow = New GBasic.GBDouble
        DTurnOverEUR = New GBasic.GBDouble
        InvoiceRestNow = New GBasic.GBDouble

        Call Class_Initialize_Renamed()
    End Sub

#End Region

End Class
