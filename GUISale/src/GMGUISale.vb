' Drives the sale screen's back-end work: it keeps a list of invoicing link tickets, builds device
' print requests for tickets, receipts and duplicates, fills invoicing report formulas, and turns
' sold operations into cancelling operations. The printing methods share state through the global
' GD object. EditTicket and EditDuplicate first load TicketToEdit and MainTicketToEdit;
' SetGlobalGDataForPrinting then fills the session and client fields ending in ToEdit, and
' SetNumTicketToEdit and InfoToEdit fill per-unit numbers, prices and RTickets. Only after all
' that does PrepareToEdit run on the printing format. Cancellation starts at CancelTransaction or
' CancelSOperation: PrepareCancelOp rewrites a copy of each source, and FinishCancelOpe,
' CancelCaution, CancelMoreInfo and the two link-ticket passes store it in slices. Every stored
' new operation takes the next value of GGlobal.SOperation.InternalRef, so these steps must run
' one after another.
Option Explicit On

Imports GSDControl.GAccessControl
Imports GDevice.GDeclaration

Friend Class GMGUISale

	''' <summary>
	''' Message numbers within message group 30, looked up by FindMsg and passed to the error setup
	''' in IsContextCustomerOK; the numeric values are the lookup keys, so they must keep these
	''' exact values.
	''' </summary>
	Private Enum ELabel
		EReceiptNoSupport = 0
		EReceiptNoPrintingFormat = 1
		EInvalidContextCustomer = 4
    End Enum

    'Code of fields more info by default
    Private Const IContractCustomer As String = "IContractCustomer - 01"
    ''' <summary>
    ''' These constants, with IContractCustomer above, are passed to CRInvoicing.SubreportToChange
    ''' by EditInvoicing and EditInvoicingLight; each must equal a subreport name inside the loaded
    ''' report file.
    ''' </summary>
    Private Const ICompany As String = "ICompany - 01"
    Private Const ITax As String = "SEInvoiceTax - 01"
    Private Const IDetailBis As String = "DetailBis"
    Private Const IAccount As String = "IAccount - 01"
    Private Const IPayment As String = "PaymentType"
    Private Const IMoreInf As String = "MoreInf"
    Private Const IKCNum As String = "KCNUM"

    ''' <summary>
    ''' Mode for CancelSOperation. ECancelAll is what CancelTransaction passes. ECancelNotPrinted
    ''' skips slices whose units are not flagged by CheckNotPrintedWithArray and skips the final
    ''' link-ticket pass. In CancelLinkTicketFinal, only ECancelAll cancels print-apart link tickets
    ''' whole, so ECancelOpe and ECancelNotPrinted both skip them there.
    ''' </summary>
    Enum ECancelSOperationMode
        ECancelAll
        ECancelNotPrinted
        ECancelOpe
    End Enum

    'Code of fields invoicing report
    Enum ESInvoicing
        ''' <summary>
        ''' Message numbers in group 53 used as report captions; the values come from member order
        ''' starting at 0 with ESITitle, so inserting a member shifts the caption of every later
        ''' member.
        ''' </summary>
        ESITitle
        ESINumber
        ESIEdition
        ESIAt
        ESITicketLabel
        ESITax
        ESIUnitPrice
        ESIQuantity
        ESIAmount
        ESITotalAmount
        ESIPaymentType
        ESSIAmountHT
        ESSITax
        ESSIAmountTax
        ESSIRIB
        ESSIHome
        ESSIOwner
        ESIComment
        ESIVoucher
        ESINVoucher
        EFNumFac
        EFGDate
        EFGRef
        EFGClient
        EFGPage
        EFdVoucher
        EFDAccDate
        EFDRef
        EFDLabel
        EFDQty
        EFDPU
        EFDTax
        EFDAmount
        EFGAmountHT
        EFGTaxAmount
        EFGTotal
        EFCTel
        EFCFax
        EFCSiren
        EFCCapital
        EFCActCode
        EFGAccount
        EFGTotalHT
        EFGTotalTax
        EFGTax
        EFTitle
        EFEPayment
        EFDNum
        EFGContractCust
        EFOrder
        EFOrderTitle
        EFDPUNoTax
        EFDAmountNoTax
        EFGTotalNoTax
        ESIAmountNoTax
        ESITotalAmountNoTax
    End Enum

    ''' <summary>
    ''' Report document built anew by each EditInvoicing or EditInvoicingLight call and dropped by
    ''' ResetCrystalObjects.
    ''' </summary>
    Private CRInvoicing As GUI.GReportDoc

    'Invoicing Link tickets
    Public NumLinkTicket As Short
    Public LinkTickets As New GCollectionGLinkTicket

    'Default view support
    Public DefaultViewSupport As GData.GViewSupport
    ''' <summary>
    ''' Set by LoadSupports: DefaultViewSupport keeps the first local-reader view support reading
    ''' the external token zone, and this flag turns True when another one matches.
    ''' </summary>
    Public MoreThanOneDefaultViewSupport As Boolean

    'Variable to prepare coding
    Public SSaleMoreInfos As New GBasic.GCollectionGBString

    ''' <summary>
    ''' First print support whose printer source is the external token zone, found by LoadSupports;
    ''' stays Nothing when none exists.
    ''' </summary>
    Public DefaultExternalContactlessSupport As GData.GPrintSupport

    ''' <summary>
    ''' Keys in MoreInfoCodes index MoreInfoValues and MoreInfoStores in AddNewMoreInfoSystem, so
    ''' all three collections must hold the same keys.
    ''' </summary>
    Public MoreInfoCodes As GBasic.GCollectionString
    Public MoreInfoValues As GBasic.GCollectionGBString
    Public MoreInfoStores As GBasic.GCollectionBoolean

    ''' <summary>
    ''' Returns the text of message number num in group 30; the enum value itself is the message
    ''' number.
    ''' </summary>
    Private Shared Function FindMsg(ByVal num As ELabel) As String
        FindMsg = GGlobal.MMessage.FindMessage(30, CInt(num))
    End Function

    'Reset the Crystal Object for the Invoicing
    Public Sub ResetCrystalObjects()

        ' The header report held by GR is disposed before CRInvoicing is dropped, so the next
        ' invoicing call starts from a new document.
        GReportGRGlobal_definst.GR.RSHeader.DisposeCR()
        CRInvoicing = Nothing

    End Sub

#Region "Link Tickets"

    'Description: Delete a Link Ticket
    'Created : 4.3.4
    Friend Function DeleteLinkTicket(ByRef LinkTicket As GLinkTicket) As Boolean
        ' Matches on InternalRef only and removes just the first match. The loop exits right after
        ' Remove because the For bound was fixed when the loop began and the collection has now
        ' shrunk. Returns True whether or not anything matched.
        Dim Retour As Boolean = True
        Dim i As Short

        For i = 1 To LinkTickets.Count
            If LinkTickets.Item(i).InternalRef = LinkTicket.InternalRef Then
                LinkTickets.Remove(i)
                Exit For
            End If
        Next
        Return Retour
    End Function
    'Description: Add a Link Ticket
    'Created : 4.3.4
    Friend Function AddNewLinkTicket(ByRef LinkTicket As GLinkTicket) As Boolean
        ' No duplicate check by InternalRef is made; the result is always True.
        Dim Retour As Boolean = True

        LinkTickets.Add(LinkTicket)
        Return Retour
    End Function
    'Description: Delete all Link Tickets
    'Created : 4.3.4
    Friend Sub DeleteAllLinkTicket()
        ' Replaces the collection instead of clearing it. NumLinkTicket is not reset, so any new
        ' walk must begin with FindFirstLinkTicket.
        LinkTickets = New GCollectionGLinkTicket
    End Sub
    'Description: Find the First Link Ticket
    'Created : 4.3.4
    Friend Function FindFirstLinkTicket(ByRef LinkTicket As GLinkTicket) As Boolean
        ' Puts the cursor on item 1 and copies that item into the caller's LinkTicket through
        ' InitLinkTicket. On an empty list it returns False and leaves both the cursor and
        ' LinkTicket untouched.
        Dim Retour As Boolean

        Retour = True
        If LinkTickets.Count = 0 Then
            Retour = False
        Else
            NumLinkTicket = 1
            Call InitLinkTicket(LinkTickets.Item(NumLinkTicket), LinkTicket)
        End If
        Return Retour
    End Function
    'Description: Find the Next Link Ticket
    'Created : 4.3.4
    Friend Function FindNextLinkTicket(ByRef LinkTicket As GLinkTicket) As Boolean
        ' Advances the shared cursor and copies the next item. It returns False once the cursor is
        ' already on the last item. Example: with 3 items, after FindFirstLinkTicket (cursor 1)
        ' two calls return True (cursor 2, then 3) and the third returns False.
        Dim Retour As Boolean

        Retour = True
        If NumLinkTicket = LinkTickets.Count Then
            Retour = False
        Else
            NumLinkTicket = NumLinkTicket + 1
            Call InitLinkTicket(LinkTickets.Item(NumLinkTicket), LinkTicket)
        End If
        Return Retour
    End Function
    'Description: Find a Link Ticket according to the num
    'Created : 4.3.4
    Public Function FindLinkTicket(ByRef InternalRef As Double, ByRef LinkTicket As GLinkTicket) As Boolean
        ' Copies the first item whose InternalRef equals the given value into LinkTicket. The
        ' result is True in every case; when nothing matches, LinkTicket keeps the values the
        ' caller passed in.
        Dim Retour As Boolean
        Dim LT As GLinkTicket
        Retour = True
        For Each LT In LinkTickets
            If LT.InternalRef = InternalRef Then
                Call InitLinkTicket(LT, LinkTicket)
                Exit For
            End If
        Next LT
        Return Retour
    End Function
    'Description: Initialize a Link Ticket
    'Created : 4.3.4
    Public Sub InitLinkTicket(ByRef LT As GLinkTicket, ByRef LinkTicket As GLinkTicket)

        ' Copies field by field from LT into LinkTicket. Wrapped fields are assigned through
        ' .Value, so LinkTicket keeps its own wrapper objects. Used in both directions: reading
        ' items out in the Find methods and writing an edited ticket back in UpdateLinkTicket. A
        ' field added to GLinkTicket must also be added here, or it will travel in neither
        ' direction.
        LinkTicket.InternalRef = LT.InternalRef
        LinkTicket.LinkQuantity = LT.LinkQuantity
        LinkTicket.TicketLabel.Value = LT.TicketLabel.Value
        LinkTicket.Label.Value = LT.Label.Value
        LinkTicket.Quantity = LT.Quantity
        LinkTicket.Code.Value = LT.Code.Value
        LinkTicket.Usage = LT.Usage
        LinkTicket.MinUnit = LT.MinUnit
        LinkTicket.MaxUnit = LT.MaxUnit
        LinkTicket.NumberOfPrinted = LT.NumberOfPrinted
        LinkTicket.LOptional.Value = LT.LOptional.Value
        LinkTicket.Amount.Value = LT.Amount.Value
        LinkTicket.UnitPrice.Value = LT.UnitPrice.Value
        LinkTicket.MoreInfoLink.Value = LT.MoreInfoLink.Value
        LinkTicket.SupportUsed.Value = LT.SupportUsed.Value
        LinkTicket.TaxRate.Value = LT.TaxRate.Value
        LinkTicket.PriceMode = LT.PriceMode
        LinkTicket.DiscountRate.Value = LT.DiscountRate.Value
        LinkTicket.bPrintedApart = LT.bPrintedApart

    End Sub

    ''' <summary>
    ''' Writes LinkTicket's fields onto the list item with the same InternalRef, calling
    ''' InitLinkTicket with its arguments reversed. An unmatched ref changes nothing, and the result
    ''' is True either way.
    ''' </summary>
    Public Function UpdateLinkTicket(ByRef LinkTicket As GLinkTicket) As Boolean

        Dim LT As GLinkTicket
        Dim Retour As String
        Retour = True
        For Each LT In LinkTickets
            If LT.InternalRef = LinkTicket.InternalRef Then
                Call InitLinkTicket(LinkTicket, LT)
                Exit For
            End If
        Next LT
        UpdateLinkTicket = CBool(Retour)
    End Function

#End Region

#Region "Sale More Infos"
    Private Function KeyMoreInfo(ByRef SSaleMoreInfo As GSale.GSSaleMoreInfo) As String

        ' Key has the form cashStateRef-operationRef-moreInfoRef. Str puts a leading space before
        ' non-negative numbers, and Trim removes it. Example: cash state 'A', operation 12 and
        ' more info 3 give 'A-12-3'.
        KeyMoreInfo = SSaleMoreInfo.SCashState_InternalRef.Value & "-" & _
                      Trim(Str(SSaleMoreInfo.SOperation_InternalRef)) & "-" & _
                      Trim(Str(SSaleMoreInfo.InternalRef))

    End Function

#End Region

    'Description: Read and store all supports loaded on workstation : View and print supports
    'Created: 4.3.3
    Friend Function LoadSupports(ByRef CompanyCode As GBasic.GBString, ByRef CompanyName As GBasic.GBString) As Boolean
        ' Scans the view supports that have permission and keeps the first one whose reader is
        ' local and reads the external token zone; later matches only set
        ' MoreThanOneDefaultViewSupport. Nothing is reset first, so a second call keeps the
        ' earlier DefaultViewSupport and reports even the same support as an extra match.
        ' CompanyCode and CompanyName are not read.
        Dim ViewSupport As GData.GViewSupport

        For Each ViewSupport In GData.GViewSupport.ViewPermissionSupports
            If ViewSupport.Reader.ReaderType.Code = GDevice.GDeclaration.EReaderType.ERTLocal AndAlso _
               ViewSupport.ReaderSource.Value = GDevice.GDeclaration.EPaperSource.EPSExternalTokenZone Then

                If DefaultViewSupport Is Nothing Then
                    DefaultViewSupport = ViewSupport
                Else
                    MoreThanOneDefaultViewSupport = True
                End If
            End If
        Next

        ' The print-support pass keeps the first support on the external token zone and stops
        ' there. The function returns True whether or not either pass found a support.
        Dim ExternalContactlessSupports() As GData.GPrintSupport = GData.GPrintSupport.GetSupports(GDevice.GDeclaration.SupportTypeEnum.EPrintSupport)

        Dim SupportDefaultExternalContactless As GData.GPrintSupport
        For Each SupportDefaultExternalContactless In ExternalContactlessSupports
            If SupportDefaultExternalContactless.PrinterSource.Value = GDevice.GDeclaration.EPaperSource.EPSExternalTokenZone Then
                Me.DefaultExternalContactlessSupport = SupportDefaultExternalContactless
                Exit For
            End If
        Next

        LoadSupports = True

    End Function


    'Description: Reprint a receipt
    'Created : 4.5.a
    Public Function EditReceipt(ByVal TransactionCode As Integer) As Boolean
        ' Reprints a receipt for a transaction. The company, its receipt support code, a valid
        ' print support for that code, and a receipt printing format for the printer type must
        ' each be found, or the method returns False. A missing code or format also sets the GD
        ' error message. It then prepares the receipt data, builds one ticket request and waits on
        ' it through PrintRequest.
        Dim C As GData.GCompany
        Dim PF As GData.GPrintingFormat
        Dim Request As GDevice.GRequest
        Dim PS As GData.GPrintSupport

        C = GData.GDataProxy.GetCompany(GGlobal.UI.CompanyCode.Value)
        If C Is Nothing Then
            EditReceipt = False
            Exit Function
        End If

        ' An empty receipt support code means none is set up for the company.
        If C.ReceiptSupport_Code.Value = "" Then
            GDataGDGlobal_definst.GD.Error.message.Message = FindMsg(ELabel.EReceiptNoSupport)
            EditReceipt = False
            Exit Function
        End If

        PS = GData.GPrintSupport.FindValidPrintSupport(GGlobal.UI.CompanyCode.Value, C.ReceiptSupport_Code.Value, GDevice.GDeclaration.SupportTypeEnum.EPrintSupport)
        If PS Is Nothing Then
            EditReceipt = False
            Exit Function
        End If

        PF = New GData.GPrintingFormat
        If Not C.FindReceiptPrintingFormat(PS.Printer.PrinterTypeCode, PF) Then
            GDataGDGlobal_definst.GD.Error.message.Message = FindMsg(ELabel.EReceiptNoPrintingFormat)
            EditReceipt = False
            Exit Function
        End If

        Request = New GDevice.GRequest
        ' PreparePrintingReceipt runs before the request is filled. The company, cash desk, model
        ' and user on the request come from the current SCashState, not from the company found
        ' above.
        Call GSaleGSLGlobal_definst.GSL.PreparePrintingReceipt(TransactionCode)
        Request.RequestType = GDevice.GDeclaration.ERequestType.ERTTicket
        Request.PaperSource = PS.PrinterSource.Value
        Request.Support = New GBasic.GCodeAndCompany(PS.Support.Code.Value, PS.Support.CompanyCode.Value)
        ' The ticket code stays empty. The request is identified by Code, 'R' plus the transaction
        ' number; for example transaction 42 gives 'R42'.
        Request.TicketCode.Value = ""
        Request.CompanyCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.CompanyCode.Value
        Request.CashDeskCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode.Value
        Request.CashDeskModelCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.CashDeskModelCode.Value
        Request.UserCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.UserCode.Value
        Request.Quantity = 1
        Request.PrintingFormatCode.Value = PF.Code.Value
        Request.LocalPrinterCode = PS.Printer.LocalPrinterCode
        Request.DistantPrinterCode = PS.Printer.DistantPrinterCode
        Request.Code.Value = "R" & Trim(Str(TransactionCode))
        Request.Status = GDevice.GDeclaration.ERequestStatus.ERSToPrint

        ' PrepareToEdit hands the request to the printing format; if it fails, nothing is printed
        ' or waited on.
        If Not PF.PrepareToEdit(Request, False) Then
            EditReceipt = False
            Exit Function
        End If

        If Not PrintRequest(Request, PS) Then
            EditReceipt = False
            Exit Function
        End If

        EditReceipt = True
    End Function

    ''' <summary>
    ''' Waits for earlier requests, re-enables the sale timer, and then waits with
    ''' WaitUntilBeginningTreatingRequest(10) for the device side to start on this request. If it
    ''' does not start, the request is deleted and False is returned; otherwise the result is what
    ''' WaitingStatus reports for the support label and printer names.
    ''' </summary>
    Private Function PrintRequest(ByVal Request As GDevice.GRequest, ByVal ps As GData.GPrintSupport) As Boolean

        ' WaitUntilRequestsInProcess switches tmrSale off and sets the wait cursor;
        ' ReActivateTimer on the next line restores both, so the pair must stay together.
        WaitUntilRequestsInProcess()

        ReActivateTimer()
        With Request
            If Not .WaitUntilBeginningTreatingRequest(10) Then
                Call Request.DeleteWait()
                PrintRequest = False
                Exit Function
            End If
        End With
        PrintRequest = Request.WaitingStatus(ps.Support.Label.Value, ps.Printer.PrinterName, ps.Printer.LocalPrinterCode)
    End Function
    'Description: Print a ticket
    'Created : 3.6.1
    'Modified : 4.0.1 - Check sale more info session
    Public Sub EditTicket(ByRef sope As GSale.GSOperation, _
                          Optional ByVal RequiredSerialNumber As String = "", _
                          Optional ByRef PersoClient As GDevice.GPersoClient = Nothing, _
                          Optional ByRef InitialRTicket As GDevice.GRTicketCode = Nothing, _
                          Optional ByRef SpecialPrintingFormat As GData.GPrintingFormat = Nothing, _
                          Optional ByRef BadgeHistoToEdit As GGCLient.GBadgeHisto = Nothing, _
                          Optional ByRef EndBatch As GBasic.GBBoolean = Nothing, _
                          Optional ByVal Permission As GSDControl.PermissionView = Nothing)

        ' Prints every unit of a sale or cancellation operation. It stops early for non-sale
        ' types, negative quantities, the -2 marker, and tickets that are not Printable (for
        ' cancellations, without CRetraining). With printing disabled it only records all units as
        ' printed. Otherwise it numbers the tickets, stores the operation, fills GD, and sends one
        ' request per unit, changing support and format when the unit order passes the current
        ' support range. Duplicates are sent after each ticket or after all tickets, depending on
        ' DuplicataAfterTickets.
        Dim Request As GDevice.GRequest
        Dim PriceGroup As New GData.GPriceGroup
        Dim PF As New GData.GPrintingFormat
        Dim NumOrder As Short
        Dim SSupport As GSale.GSSaleSupport
        Dim PSSourceOpe As GSale.GSOperation
        Dim tFirstDuplicate As Boolean
        Dim bDuplicate As Boolean
        Dim DRequest As GDevice.GRequest = Nothing
        Dim DPrintingFormat As GData.GPrintingFormat = Nothing
        Dim PF_Type As GData.GDeclaration.EPFType


        ' Special treatment for Barcode and NonRectangularControl cancellation
        If sope.NumberOfPrinted = CInt(-2) AndAlso sope.OperationType = GSale.GDeclaration.EOperation.EOPCancellation AndAlso Permission IsNot Nothing Then
            ' A cancellation with the -2 marker and a Permission goes only to the access-control
            ' layer. The permission is cancelled when barcode tickets are supported, and nothing
            ' is printed in either case.
            If GSDControl.GAccessControl.CurrentAccessControl.IsAccessControlFeatureSupported(AccessControlFeaturesEnum.BarcodeTicket) Then
                GSDControl.GAccessControl.CurrentAccessControl.CancelPermission(sope.CompanyCode.Value, Permission)
            End If
            Exit Sub
        End If

        ' Or, not OrElse, so every condition is evaluated. This exit covers operations that are
        ' not sales, negative quantities and the -2 marker on any remaining type.
        If Not GSaleGSLGlobal_definst.GSL.IsSaleOperation(sope.OperationType) Or sope.Quantity < 0 Or (sope.NumberOfPrinted = CInt(-2)) Then
            Exit Sub
        End If
        ' Picks the printing-format family used in every lookup below; PrepareDuplicate makes the
        ' same choice on its own.
        If Not GSaleGSLGlobal_definst.GSL.IsCancelOperation(sope.OperationType) Then
            PF_Type = GData.GDeclaration.EPFType.EPFTSale
        Else
            PF_Type = GData.GDeclaration.EPFType.EPFTCancellation
        End If

        ' Loads the ticket definition into GD.TicketToEdit. The printable checks, the format
        ' lookups and InfoToEdit all read it from there.
        Call GDataGDGlobal_definst.GD.FindTicketWithoutKeyInPG(sope.PriceGroupCode, sope.TicketCompanyCode, sope.TicketCode, sope.Usage, GDataGDGlobal_definst.GD.TicketToEdit)

        ' Cancellations print only when the ticket has CRetraining; sales print only when it is
        ' Printable.
        If GSaleGSLGlobal_definst.GSL.IsCancelOperation(sope.OperationType) Then
            If Not GDataGDGlobal_definst.GD.TicketToEdit.CRetraining.Value Then
                Exit Sub
            End If
        ElseIf Not GDataGDGlobal_definst.GD.TicketToEdit.Printable.Value Then
            Exit Sub
        End If


        ' MainTicketToEdit is cleared first. A non-link operation, or a link operation whose main
        ' operation is not found, therefore prints empty main-ticket fields instead of values left
        ' by an earlier ticket.
        GDataGDGlobal_definst.GD.MainTicketToEdit.MinUnit = 0
        GDataGDGlobal_definst.GD.MainTicketToEdit.Code.Value = ""
        GDataGDGlobal_definst.GD.MainTicketToEdit.Label.Value = ""
        PSSourceOpe = New GSale.GSOperation
        If GSaleGSLGlobal_definst.GSL.IsLinkOperation(sope.OperationType) Then
            If GSaleGSLGlobal_definst.GSL.FindSOperation(sope.MainInternalRef, PSSourceOpe) Then
                GDataGDGlobal_definst.GD.MainTicketToEdit.MinUnit = PSSourceOpe.Usage
                GDataGDGlobal_definst.GD.MainTicketToEdit.Code.Value = PSSourceOpe.TicketCode.Value
                GDataGDGlobal_definst.GD.MainTicketToEdit.Label.Value = PSSourceOpe.TicketLabel.Value
            End If
        End If

        ' The duplicate count starts at -2 and becomes 0 only after PrepareDuplicate succeeds; the
        ' AddNewUpdateSOperation calls below store it.
        sope.NumberOfDuplicate = CInt(-2)
        Request = New GDevice.GRequest

        ' With printing disabled, the operation is stored with NumberOfPrinted equal to its
        ' quantity and no request is built.
        If Not GGlobal.UI.PrintEnabled() Then
            sope.NumberOfPrinted = sope.Quantity
            Call GGlobal.MGUISale.AddNewUpdateSOperation(sope, GDeclaration.EAddNewUpdateSOperation.EUpdateMode, True)
            Exit Sub
        End If

        SSupport = New GSale.GSSaleSupport

        ' Nothing is printed unless the operation has a sale support at order 1. That entry also
        ' sets the first support range checked inside the loop.
        If sope.FindSSaleSupport(CShort(1), SSupport) Then
            If PF_Type = GData.GDeclaration.EPFType.EPFTSale Then
                'Read and increment NumControlFirst and NumControlTicket
                sope.NumControlTicket = GGlobal.SCashDesk.NumTicket
                ' For sales only, the control number is the cash desk's running NumTicket,
                ' SetNumFirstTicket assigns the first ticket number, and the desk counter advances
                ' by the quantity. Example: NumTicket 100 with quantity 3 gives NumControlTicket
                ' 100 and leaves NumTicket at 103. Cancellations keep the numbers they already
                ' carry.
                Call GSaleGSLGlobal_definst.GSL.SetNumFirstTicket(sope, False)
                Call GGlobal.SCashStateControl.Update(True)
                GGlobal.SCashDesk.NumTicket = GGlobal.SCashDesk.NumTicket + sope.Quantity
                Call GGlobal.SCashDesk.Update(True)
            End If
            'Add a new SOperation : modify the numfirst and numcontrol and number of duplicate
            sope.NumberOfPrinted = CInt(0)
            ' Storing with NumberOfPrinted 0 before any request is built keeps the newly assigned
            ' ticket numbers in storage even if printing later fails.
            Call GGlobal.MGUISale.AddNewUpdateSOperation(sope, GDeclaration.EAddNewUpdateSOperation.EUpdateMode, True)

            ' The price group is read once and reused by every FindPrintingFormatInPG call, for
            ' the first support and for each later one.
            Call GDataGDGlobal_definst.GD.FindPriceGroup(sope.TicketCompanyCode, sope.PriceGroupCode, PriceGroup)

            ' Ticket requests for sales and cancellation requests for cancellations, matching the
            ' format family.
            If PF_Type = GData.GDeclaration.EPFType.EPFTSale Then
                Request.RequestType = GDevice.GDeclaration.ERequestType.ERTTicket
            End If
            If PF_Type = GData.GDeclaration.EPFType.EPFTCancellation Then
                Request.RequestType = GDevice.GDeclaration.ERequestType.ERTCancellation
            End If
            Request.CompanyCode.Value = sope.CompanyCode.Value
            Request.CashDeskCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode.Value
            Request.CashDeskModelCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.CashDeskModelCode.Value
            Request.UserCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.UserCode.Value
            Request.StartValidityDate.Value = sope.StartValidityDate.Value
            Request.StopValidityDate.Value = sope.EndValidityDate.Value

            Request.IsDeposit = sope.Deposit.Value
            ' Each request carries a quantity of 1; the loop below sends one request per unit.
            Request.Quantity = 1
            Request.PriceGroupCode.Value = sope.PriceGroupCode.Value
            Request.PersoClient = PersoClient
            Request.ClientCode.Value = sope.ClientCode.Value
            Request.ContractCustomerCode.Value = sope.ContractCustomerCode.Value
            ' Must run before any PrepareToEdit call: it fills the GD fields ending in ToEdit
            ' (company, user, validity, discount, client and card) that are used in printing.
            SetGlobalGDataForPrinting(sope, BadgeHistoToEdit)

            ' A caller-supplied format is used for the first support range only; later ranges in
            ' the loop look up their own format.
            If SpecialPrintingFormat Is Nothing Then
                'Prepare the PrintingFormat
                GDataGDGlobal_definst.GD.TicketToEdit.FindPrintingFormatInPG(PriceGroup, SSupport.CompanyCode, SSupport.SupportCode, CType(SSupport.PrinterTypeCode, GDevice.GDeclaration.EPrinterType), PF_Type, PF)
            Else
                PF = SpecialPrintingFormat
            End If
            Request.PrintingFormatCode.Value = PF.Code.Value
            Request.LocalPrinterCode = SSupport.LocalPrinterCode
            Request.DistantPrinterCode = SSupport.DistantPrinterCode
            Request.PaperSource = CType(SSupport.PaperSource, GDevice.GDeclaration.EPaperSource)
            Request.Support = New GBasic.GCodeAndCompany(SSupport.SupportCode.Value, SSupport.CompanyCode.Value)
            ' The device ticket code is the ticket code followed by its usage; code 'AB' with
            ' usage 2 gives 'AB2'.
            Request.TicketCode.Value = sope.TicketCode.Value & Trim(Str(sope.Usage))
            ' A cancellation whose ticket retraining type is ERTCTicketNumber gets a blank ticket
            ' code. InfoToEdit makes the same test and then adds no RTicket for the operation
            ' itself.
            If GSaleGSLGlobal_definst.GSL.IsCancelOperation(sope.OperationType) And GDataGDGlobal_definst.GD.TicketToEdit.CRetrainingType = GData.GDeclaration.ERetrainingType.ERTCTicketNumber Then
                Request.TicketCode.Value = ""
            End If
            ' The main ticket code copies the value after any blanking above.
            Request.MainTicketCode.Value = Request.TicketCode.Value
            ' tFirstDuplicate makes PrepareDuplicate run once, on the first unit whose support
            ' asks for a duplicate; bDuplicate records whether that call succeeded.
            tFirstDuplicate = True
            For NumOrder = 1 To CShort(sope.Quantity)
                Request.SerialNumberToCheck.Value = RequiredSerialNumber
                ' The current support covers orders NumOrder to NumOrder+Quantity-1. Past that
                ' end, the support for this order is fetched and the format, printers, paper
                ' source and support are switched. Example: a support at order 1 with quantity 2
                ' covers units 1 and 2, so unit 3 triggers a lookup. If no support is found, the
                ' previous settings stay.
                If NumOrder > CShort(SSupport.NumOrder + SSupport.Quantity) - 1 Then
                    If sope.FindSSaleSupport(NumOrder, SSupport) Then
                        GDataGDGlobal_definst.GD.TicketToEdit.FindPrintingFormatInPG(PriceGroup, SSupport.CompanyCode, SSupport.SupportCode, CType(SSupport.PrinterTypeCode, GDevice.GDeclaration.EPrinterType), PF_Type, PF)
                        Request.PrintingFormatCode.Value = PF.Code.Value
                        Request.LocalPrinterCode = SSupport.LocalPrinterCode
                        Request.DistantPrinterCode = SSupport.DistantPrinterCode
                        Request.PaperSource = CType(SSupport.PaperSource, GDevice.GDeclaration.EPaperSource)
                        Request.Support = New GBasic.GCodeAndCompany(SSupport.SupportCode.Value, SSupport.CompanyCode.Value)
                    End If
                End If

                'Parameters of the Ticket application
                Call SetNumTicketToEdit(PSSourceOpe, sope, NumOrder)
                ' The same Request object is reused for every unit but gets a new code, built from
                ' the operation ref and this unit's ticket and control numbers.
                Request.Code.Value = MakeRequestCode(sope, NumOrder)

                'Parameters of the Card application
                Call InfoToEdit(Request, sope, NumOrder, False, InitialRTicket, Permission)
                ' When EndBatch is given, it overrides batch numbering: True marks the request as
                ' 1 of 1, False as 1 of 2. Without it, the unit order and the operation quantity
                ' are used, for example unit 2 of 3.
                If Not EndBatch Is Nothing Then
                    If EndBatch.Value = True Then Request.BatchNumOrder = 1 : Request.BatchQuantity = 1
                    If EndBatch.Value = False Then Request.BatchNumOrder = 1 : Request.BatchQuantity = 2
                Else
                    Request.BatchNumOrder = NumOrder : Request.BatchQuantity = sope.Quantity
                End If
                ' A blank format code means no printing format was found, so the request is added
                ' directly with AddNew instead of going through PrepareToEdit.
                If Not PF.Code.Value = "" Then
                    Call PF.PrepareToEdit(Request, False)
                Else
                    'Add Request
                    Call Request.AddNew()
                End If

                ' Duplicates follow the Duplicate flag of the support that covers the current
                ' unit.
                If SSupport.Duplicate.Value Then
                    If tFirstDuplicate Then
                        tFirstDuplicate = False
                        If PrepareDuplicate(sope, GDataGDGlobal_definst.GD.TicketToEdit, DRequest, DPrintingFormat) Then
                            bDuplicate = True
                            ' Update duplicate status 
                            sope.NumberOfDuplicate = CInt(0)
                            Call GGlobal.MGUISale.AddNewUpdateSOperation(sope, GDeclaration.EAddNewUpdateSOperation.EUpdateMode, True)
                        End If
                    End If
                    ' When duplicates are not deferred, each unit's duplicate goes out right after
                    ' its ticket, with a '-D' request code and the same unit data. InfoToEdit gets
                    ' no initial RTicket and no permission for it.
                    If Not GGlobal.SConfig.DuplicataAfterTickets And bDuplicate Then
                        DRequest.Code.Value = MakeDuplicateRequestCode(sope, NumOrder)
                        Call InfoToEdit(DRequest, sope, NumOrder, False, Nothing)

                        Call DPrintingFormat.PrepareToEdit(DRequest, False)

                    End If
                End If
            Next NumOrder


            ' Deferred duplicates: after all tickets are sent, the support ranges are walked again
            ' from order 1, and one duplicate is sent for each unit whose support asks for it.
            If GGlobal.SConfig.DuplicataAfterTickets And bDuplicate Then

                ' The support is read again from order 1 because the main loop left it on the last
                ' range.
                Call sope.FindSSaleSupport(CShort(1), SSupport)
                For NumOrder = 1 To CShort(sope.Quantity)

                    If NumOrder > CShort(SSupport.NumOrder + SSupport.Quantity) - 1 Then
                        Call sope.FindSSaleSupport(NumOrder, SSupport)
                    End If

                    If SSupport.Duplicate.Value Then

                        DRequest.Code.Value = MakeDuplicateRequestCode(sope, NumOrder)

                        'Parameters of the Ticket application
                        Call SetNumTicketToEdit(PSSourceOpe, sope, NumOrder)

                        'Parameters of the Card application
                        Call InfoToEdit(DRequest, sope, NumOrder, False, Nothing)
                        ' Batch numbering here always uses the operation quantity, even when
                        ' EndBatch was given for the tickets.
                        DRequest.BatchNumOrder = NumOrder : DRequest.BatchQuantity = sope.Quantity
                        Call DPrintingFormat.PrepareToEdit(DRequest, False)
                    End If

                Next NumOrder

            End If

        End If

    End Sub

    Private Sub AddUpidInRequestForBarcodeCancellation(ByVal r As GDevice.GRequest, ByVal sope As GSale.GSOperation, ByVal numOrder As Integer, ByVal rticket As GDevice.GRTicketCode)


        ' Acts only on cancellation requests, and only when access control exists and supports
        ' both Security and BarcodeTicket. It reads the serial number, UPID and order item id
        ' stored for unit numOrder. When they are found, UPID and order item go on the RTicket and
        ' the serial number becomes the request's SerialNumberToCheck; otherwise request and
        ' RTicket stay as they were.
        If r.RequestType = GDevice.GDeclaration.ERequestType.ERTCancellation Then
            If GSDControl.GAccessControl.CurrentAccessControl IsNot Nothing Then
                If GSDControl.GAccessControl.CurrentAccessControl.IsAccessControlFeatureSupported(AccessControlFeaturesEnum.Security) AndAlso _
                   GSDControl.GAccessControl.CurrentAccessControl.IsAccessControlFeatureSupported(AccessControlFeaturesEnum.BarcodeTicket) Then

                    Dim serialNumber As String = String.Empty
                    Dim uPid As String = String.Empty
                    Dim OrderItemId As String = String.Empty
                    If sope.FindPermissionIdInDB(numOrder, serialNumber, uPid, OrderItemId) Then
                        rticket.PermissionUPID = uPid
                        rticket.OrderItemId = OrderItemId
                        r.SerialNumberToCheck.Value = serialNumber
                    End If


                End If
            End If

        End If
    End Sub
    ''' <summary>
    '''  Loop on all Canceled transactions and treat all cancel operations that can be linked to a Rotating Card
    '''   (i.e. Sale Ticket cancelled intel)
    ''' </summary>
    ''' <param name="CancelTransactionCode">Transaction to Cancel</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub CancelAllTransactionFromDB(ByVal CancelTransactionCode As Integer)
        ' Runs only when access control exists and supports Security and BarcodeTicket. It walks
        ' every operation of the transaction and passes cancellation rows that carry the -2 marker
        ' to CancelFromDB, which cancels their permissions one unit at a time.
        If GSDControl.GAccessControl.CurrentAccessControl IsNot Nothing AndAlso _
            GSDControl.GAccessControl.CurrentAccessControl.IsAccessControlFeatureSupported(AccessControlFeaturesEnum.Security) AndAlso _
       GSDControl.GAccessControl.CurrentAccessControl.IsAccessControlFeatureSupported(AccessControlFeaturesEnum.BarcodeTicket) Then
            Dim tSOpe As GSale.GSOperation = New GSale.GSOperation()
            Dim bExists As Boolean = GSaleGSLGlobal_definst.GSL.SCashState.FindFirstSOperationFromTransaction(CancelTransactionCode, False, tSOpe)
            While bExists
                ' Or, so both types are compared; only counted and not-counted cancellation rows
                ' are considered.
                If (tSOpe.OperationType = GSale.GDeclaration.EOperation.EOPCancellation) Or _
                    (tSOpe.OperationType = GSale.GDeclaration.EOperation.EOPCancellationNotCounted) Then

                    If tSOpe.NumberOfPrinted = CInt(-2) Then
                        bExists = CancelFromDB(tSOpe)
                    End If
                End If
                bExists = GSaleGSLGlobal_definst.GSL.SCashState.FindNextSOperationFromTransaction(tSOpe)
            End While
        End If

    End Sub
    ''' <summary>
    '''  Loop on all Permission Ids stored in OperationExtendedInfo Table:
    '''    Each PermissionId has a matching Cancelled Operation of a PrePrinted Rotating Card
    '''     which has already been printed. 
    ''' </summary>
    ''' <param name="SOpe">Source Operation </param>
    ''' <remarks>
    ''' </remarks>
    Private Function CancelFromDB(ByVal SOpe As GSale.GSOperation) As Boolean

        If SOpe.NumberOfPrinted <> CInt(-2) Then
            'Already printed
            Return True
        End If

        ' For each unit from 1 to the absolute quantity, reads the stored serial number,
        ' permission id and order item id. The serial number must contain '-': its first part is
        ' converted to EChipType and its second part becomes the data-carrier id, and any further
        ' parts are ignored. A unit without stored ids, without '-', or whose CancelPermissionById
        ' result is false returns False at once, and earlier units stay cancelled.
        Dim PermissionId As String = ""
        Dim OrderItemId As String = ""
        Dim SerialNumber As String = ""
        Dim dataCarrierId As GSDControl.DataCarrierIdView
        Dim validity As Date
        ' With no end validity date on the operation, the permission validity falls back to the GD
        ' configuration EndDate.
        If SOpe.EndValidityDate.DateIsNull Then
            validity = GDataGDGlobal_definst.GD.GDConfig.EndDate.Value
        Else
            validity = SOpe.EndValidityDate.Value
        End If
        ' To Get Serial Number.
        ' To Get UPID and OrderItemId 
        For i As Integer = 1 To Math.Abs(SOpe.Quantity)
            If Not SOpe.FindPermissionIdInDB(i, SerialNumber, PermissionId, OrderItemId) Then
                Return False
            End If

            Dim idParts() As String = SerialNumber.Split(New Char() {"-"c})
            If idParts.Length > 1 Then
                dataCarrierId = New GSDControl.DataCarrierIdView( _
                    CType(idParts(0), GDevice.GDeclaration.EChipType), _
                    idParts(1))
            Else
                Return False
            End If

            If Not GSDControl.GAccessControl.CurrentAccessControl.CancelPermissionById(SOpe.CompanyCode.Value, dataCarrierId, OrderItemId, validity).Value Then
                Return False

            End If
        Next
        Return True
    End Function

    'Description: Check if the MoreInfoSession is OK
    'Created : 4.0.1
    Private Function CheckMoreInfoSession(ByVal SInfo As GSale.GSSaleMoreInfo, ByVal ValidityDate As Date, ByRef StartDate As Date, ByRef EndDate As Date) As Boolean
        ' Succeeds only when the more info exists, has the session type, and a session period of
        ' its info list whose period-type code equals the info value starts on the day of
        ' ValidityDate (from that date up to EndOfDay). The first row's StartDate and EndDate are
        ' returned through the ByRef parameters, and InfoToEdit uses them to override the request
        ' validity. On any failure StartDate and EndDate are left unchanged.
        Dim MoreInfo As GData.GMoreInfo
        Dim Req As String
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim DaySelectedOP As GBasic.GBDate
        Dim DaySelectedLimitOP As GBasic.GBDate


        MoreInfo = New GData.GMoreInfo

        DaySelectedOP = New GBasic.GBDate(ValidityDate)
        DaySelectedLimitOP = New GBasic.GBDate(DaySelectedOP.EndOfDay)
        If Not GDataGDGlobal_definst.GD.FindMoreInfo(SInfo.CompanyCode, SInfo.Code, MoreInfo) Then
            CheckMoreInfoSession = False
        ElseIf Not MoreInfo.MIType = GData.GDeclaration.EMoreInfoType.ESession Then
            CheckMoreInfoSession = False
        Else
            'Get the date of the sale
            Req = " SELECT StartDate, EndDate " & _
                  " FROM PeriodType AS PT, Period AS P " & _
                  " WHERE PT.CompanyCode" & MoreInfo.CompanyCode.VBtoSQLEgal & _
                  " AND PT.Calendar_Type=" & CStr(GData.GDeclaration.ECalendarType.Session) & _
                  " AND PT.Calendar_Code" & MoreInfo.InfoListCode.VBtoSQLEgal & _
                  " AND P.CompanyCode = PT.CompanyCode" & _
                  " AND P.Calendar_Type = PT.Calendar_Type" & _
                  " AND P.Calendar_Code = PT.Calendar_Code" & _
                  " AND P.PeriodType_Code = PT.Code" & _
                  " AND P.StartDate>=" & DaySelectedOP.DateVBtoSQL(GDataGDGlobal_definst.GD.BaseType) & _
                  " AND P.StartDate<=" & DaySelectedLimitOP.DateTimeVBtoSQL(GDataGDGlobal_definst.GD.BaseType) & _
                  " AND PT.Code" & SInfo.Info.VBtoSQLEgal

            ' ExecuteQueryWithResultNoNbr gives no row count, so an empty result is detected
            ' through RS.EOF.
            If Not GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(Req, RS) Then
                CheckMoreInfoSession = False
            ElseIf RS.EOF Then
                CheckMoreInfoSession = False
            Else
                StartDate = CDate(RS.rdoColumns("StartDate").Value)
                EndDate = CDate(RS.rdoColumns("EndDate").Value)
                Call RS.Close()
                CheckMoreInfoSession = True
            End If
        End If

    End Function
    'Description: GData use in printing
    Private Sub SetGlobalGDataForPrinting(ByVal SOpe As GSale.GSOperation, Optional ByRef BadgeHistoToEdit As GGCLient.GBadgeHisto = Nothing)
        'Company, Cashier and Cashdesk information for a cancellation ticket
        GDataGDGlobal_definst.GD.CompanyToEdit.Value = GSaleGSLGlobal_definst.GSL.SCashState.CompanyCode.Value
        ' Copies cash-state and operation values into the GD fields ending in ToEdit, then resets
        ' and refills the client and loyalty-card fields. Company, user and cash desk come from
        ' the current SCashState, not from the operation, so a reprint shows the current session's
        ' values.
        GDataGDGlobal_definst.GD.UserToEdit.Value = GSaleGSLGlobal_definst.GSL.SCashState.UserCode.Value
        GDataGDGlobal_definst.GD.CashDeskToEdit.Value = GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode.Value
        GDataGDGlobal_definst.GD.CashDeskModelToEdit.Value = GSaleGSLGlobal_definst.GSL.SCashState.CashDeskModelCode.Value
        GDataGDGlobal_definst.GD.UseTicketToEdit = SOpe.Usage
        GDataGDGlobal_definst.GD.QuantitySaleToEdit = SOpe.Quantity
        GDataGDGlobal_definst.GD.AccountingDateToEdit.Value = GSaleGSLGlobal_definst.GSL.SCashState.AccountingDate.Value
        ' Deposit operations print with null validity dates.
        If SOpe.Deposit.Value = True Then
            GDataGDGlobal_definst.GD.StartValidityDateToEdit.SetDateNull()
            GDataGDGlobal_definst.GD.StopValidityDateToEdit.SetDateNull()
        Else
            GDataGDGlobal_definst.GD.StartValidityDateToEdit.Value = SOpe.StartValidityDate.Value
            GDataGDGlobal_definst.GD.StopValidityDateToEdit.Value = SOpe.EndValidityDate.Value
        End If
        GDataGDGlobal_definst.GD.VoucherToEdit.Value = SOpe.Voucher.Value
        GDataGDGlobal_definst.GD.OperationDateToEdit = SOpe.OperationDate.Value
        GDataGDGlobal_definst.GD.OrderNumberToEdit = SOpe.OrderCode.Value

        ' DiscountRateToEdit is reset to 0. It is replaced only for a variable price group whose
        ' period type for the start validity date has a price, in the main currency, with a
        ' non-null DiscountPrice.
        GDataGDGlobal_definst.GD.DiscountRateToEdit = 0
        Dim PriceGroup As GData.GPriceGroup = GData.GDataProxy.GetPriceGroup(SOpe.CompanyCode, SOpe.PriceGroupCode)
        If Not PriceGroup Is Nothing AndAlso PriceGroup.PGType = GData.GDeclaration.EPriceGroupType.VariablePriceGroup Then
            Dim PeriodType As New GData.GPeriodType
            If PriceGroup.FindPeriodType(SOpe.StartValidityDate, PeriodType) Then
                Dim Price As New GData.GPrice
                If GDataGDGlobal_definst.GD.FindPrice(PriceGroup.CompanyCode, PriceGroup.Code, SOpe.TicketCompanyCode, SOpe.TicketCode, SOpe.TicketMinUnit, PeriodType.CompanyCode, PeriodType.Calendar_Code, PeriodType.Calendar_Type, PeriodType.Code, GDataGDGlobal_definst.GD.MainCurrency.CompanyCode, GDataGDGlobal_definst.GD.MainCurrency.Code, Price) Then
                    If Not Price.DiscountPrice.DoubleIsNull Then
                        GDataGDGlobal_definst.GD.DiscountRateToEdit = Price.DiscountPrice.Value
                    End If
                End If
            End If
        End If

        'Client
        GDataGDGlobal_definst.GD.ResetAllClientValues()
        ' Card and loyalty fields are cleared on every call, so an operation without a client
        ' never prints the previous client's card data.
        GDataGDGlobal_definst.GD.CardNumberToEdit.Value = ""
        GDataGDGlobal_definst.GD.LoyaltyCardCreationToEdit.SetDateTimeNull()
        GDataGDGlobal_definst.GD.LoyaltyCardDeliveryToEdit.SetDateTimeNull()
        GDataGDGlobal_definst.GD.LoyaltyCardExpirationToEdit.SetDateTimeNull()
        GDataGDGlobal_definst.GD.LoyaltyContractCodeToEdit.Value = ""
        GDataGDGlobal_definst.GD.LoyaltyContractLabelToEdit.Value = ""

        Dim GBILoyaltyCardNumber As New GBasic.GBString
        Dim BadgeHisto As New GGCLient.GBadgeHisto
        Dim NumOrder As New GBasic.GBInteger
        Dim Client As New GGCLient.GClient
        Dim SMI As New GSale.GSSaleMoreInfo
        Dim ret As Boolean

        ' Client data, the photo copy and the card number are looked up only when the operation
        ' has a non-empty client code.
        If Not SOpe.ClientCode Is Nothing AndAlso Not SOpe.ClientCode.Value = "" Then

            'Get Client Information
            Call GGCLientGGCGlobal_definst.GGC.UpdateClientInfoToEdit(SOpe.CompanyCode, SOpe.ClientCode)

            Dim photoFile As String
            ' The photo is expected at PathPhoto\clientCode.jpg and is copied once into the local
            ' PRINT\PHOTO folder as cashDesk_clientCode.jpg; for example client C01 at desk D2
            ' gives D2_C01.jpg. An existing copy is not replaced.
            photoFile = System.IO.Path.Combine(GGCLientGGCGlobal_definst.GGC.PathPhoto, SOpe.ClientCode.Value)
            photoFile &= ".jpg"

            If System.IO.File.Exists(photoFile) Then

                Dim newPhotoFile As String = GBasicGBGlobal_definst.GB.GLocalPath & "\PRINT\PHOTO\" _
                                                      & GGlobal.UI.CashDesk.Code.Value & "_" & SOpe.ClientCode.Value & ".jpg"
                If Not System.IO.File.Exists(newPhotoFile) Then
                    GBasicGBGlobal_definst.GB.CopyFile(photoFile, newPhotoFile, True)
                End If
            End If

            'CardNumber
            GBILoyaltyCardNumber.Value = "LCARD"
            ' The card number is the LCARD more info at order 1. Without a caller-supplied badge
            ' history, a badge history is searched by that card number and applied when found. A
            ' caller-supplied badge history is applied instead, whether or not a card number was
            ' found.
            NumOrder.Value = CShort(1)
            ret = SOpe.FindSSaleMoreInfo(GBILoyaltyCardNumber, NumOrder, SMI)
            If ret Then
                GDataGDGlobal_definst.GD.CardNumberToEdit.Value = SMI.Info.Value
                If BadgeHistoToEdit Is Nothing Then
                    ret = GGCLientGGCGlobal_definst.GGC.FindBadgeHistoFromClientAndSerialNumber(SOpe.CompanyCode, GDataGDGlobal_definst.GD.CardNumberToEdit, Client.Code, True, BadgeHisto)
                    If ret Then
                        'Update Badge histo information
                        Call GGlobal.SMClient.UpdateBadgeHistoInfoToEdit(BadgeHisto)
                    End If
                End If
            End If

            If Not BadgeHistoToEdit Is Nothing Then
                'Update Badge histo information
                Call GGlobal.SMClient.UpdateBadgeHistoInfoToEdit(BadgeHistoToEdit)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the duplicate request and format for an operation. The ticket company's duplicate
    ''' support code (the cancellation one for cancellations) must be set and must resolve to a
    ''' valid print support. For sales, a duplicate format named on the ticket wins; otherwise the
    ''' company's duplicate format for the printer type and format family is used. On success
    ''' DRequest holds the fields shared by all units, and ps returns the print support for
    ''' EditDuplicate.
    ''' </summary>
    Private Function PrepareDuplicate(ByVal SOpe As GSale.GSOperation, ByVal TicketToEdit As GData.GTicket, ByRef DRequest As GDevice.GRequest, ByRef DPrintingFormat As GData.GPrintingFormat, Optional ByRef ps As GData.GPrintSupport = Nothing) As Boolean

        Dim Company As New GData.GCompany
        Dim DSupportCode As New GBasic.GBString
        Dim PF_Type As GData.GDeclaration.EPFType

        ' New objects are assigned even when the method later returns False, so callers never get
        ' back a request from an earlier call.
        DRequest = New GDevice.GRequest
        DPrintingFormat = New GData.GPrintingFormat

        If Not GSaleGSLGlobal_definst.GSL.IsCancelOperation(SOpe.OperationType) Then
            PF_Type = GData.GDeclaration.EPFType.EPFTSale
        Else
            PF_Type = GData.GDeclaration.EPFType.EPFTCancellation
        End If

        If Not GDataGDGlobal_definst.GD.FindCompany(SOpe.TicketCompanyCode, Company) Then
            Return False
        Else
            DSupportCode.Value = CStr(IIf(GSaleGSLGlobal_definst.GSL.IsCancelOperation(SOpe.OperationType), Company.CDuplicateSupport_Code.Value, Company.DuplicateSupport_Code.Value))
            If DSupportCode.Value = "" Then
                Return False
            Else

                ps = GData.GPrintSupport.FindValidPrintSupport(SOpe.TicketCompanyCode.Value, DSupportCode.Value, GDevice.GDeclaration.SupportTypeEnum.EPrintSupport)
                If ps Is Nothing Then
                    Return False
                Else

                    If PF_Type = GData.GDeclaration.EPFType.EPFTSale And _
                       TicketToEdit.DuplicatePrintingFormat_Code.Value <> "" Then

                        If Not GDataGDGlobal_definst.GD.FindPrintingFormat(TicketToEdit.DuplicatePrintingFormat_CompanyCode, TicketToEdit.DuplicatePrintingFormat_Code, DPrintingFormat) Then
                            Return False
                        End If
                    Else
                        If Not Company.FindDuplicatePrintingFormat(ps.Printer.PrinterTypeCode, PF_Type, DPrintingFormat) Then
                            Return False
                        End If
                    End If


                    ' The duplicate request is always of ticket type, even for a cancellation.
                    DRequest.RequestType = GDevice.GDeclaration.ERequestType.ERTTicket
                    DRequest.TicketCode.Value = SOpe.TicketCode.Value & Trim(Str(SOpe.Usage))
                    DRequest.CompanyCode.Value = SOpe.CompanyCode.Value
                    DRequest.CashDeskCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode.Value
                    DRequest.CashDeskModelCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.CashDeskModelCode.Value
                    DRequest.UserCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.UserCode.Value
                    DRequest.StartValidityDate.Value = SOpe.StartValidityDate.Value
                    DRequest.Quantity = 1
                    DRequest.PrintingFormatCode.Value = DPrintingFormat.Code.Value
                    DRequest.LocalPrinterCode = ps.Printer.LocalPrinterCode
                    DRequest.DistantPrinterCode = ps.Printer.DistantPrinterCode
                    DRequest.PaperSource = ps.PrinterSource.Value
                    DRequest.Support = New GBasic.GCodeAndCompany(ps.Support.Code.Value, ps.Support.CompanyCode.Value)
                    DRequest.ClientCode.Value = SOpe.ClientCode.Value

                    Return True
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Prints duplicates on demand for unit orders FirstNumOrder to LastNumOrder. Main-ticket and
    ''' ticket data go into GD once; then each unit gets a fresh request from PrepareDuplicate, its
    ''' numbers and RTickets, and is printed and waited on one at a time. A failing PrepareDuplicate
    ''' returns False at that unit. PrintRequest results do not affect the outcome, so True is
    ''' returned once every unit has been attempted.
    ''' </summary>
    Public Function EditDuplicate(ByVal SOpe As GSale.GSOperation, ByVal FirstNumOrder As Integer, ByVal LastNumOrder As Integer) As Boolean
        Dim DRequest As GDevice.GRequest
        Dim DPrintingFormat As GData.GPrintingFormat = Nothing
        Dim PSSourceOpe As GSale.GSOperation


        'Read the Main ticketmin unit, the main ticket code and main ticket label
        GDataGDGlobal_definst.GD.MainTicketToEdit.MinUnit = 0
        GDataGDGlobal_definst.GD.MainTicketToEdit.Code.Value = ""
        GDataGDGlobal_definst.GD.MainTicketToEdit.Label.Value = ""
        PSSourceOpe = New GSale.GSOperation
        If GSaleGSLGlobal_definst.GSL.IsLinkOperation(SOpe.OperationType) Then
            If GSaleGSLGlobal_definst.GSL.FindSOperation(SOpe.MainInternalRef, PSSourceOpe) Then
                GDataGDGlobal_definst.GD.MainTicketToEdit.MinUnit = PSSourceOpe.Usage
                GDataGDGlobal_definst.GD.MainTicketToEdit.Code.Value = PSSourceOpe.TicketCode.Value
                GDataGDGlobal_definst.GD.MainTicketToEdit.Label.Value = PSSourceOpe.TicketLabel.Value
            End If
        End If


        'Read the Ticket to edit object
        Call GDataGDGlobal_definst.GD.FindTicketWithoutKeyInPG(SOpe.PriceGroupCode, SOpe.TicketCompanyCode, SOpe.TicketCode, SOpe.Usage, GDataGDGlobal_definst.GD.TicketToEdit)
        Call SetGlobalGDataForPrinting(SOpe)

        Dim NumOrder As Integer
        For NumOrder = FirstNumOrder To LastNumOrder
            DRequest = New GDevice.GRequest
            Dim ps As GData.GPrintSupport = Nothing

            If Not PrepareDuplicate(SOpe, GDataGDGlobal_definst.GD.TicketToEdit, DRequest, DPrintingFormat, ps) Then
                Return False
            End If

            DRequest.Code.Value = MakeDuplicateRequestCode(SOpe, CShort(NumOrder))

            Call SetNumTicketToEdit(PSSourceOpe, SOpe, NumOrder)
            ' bDuplicateOnDemand True lets InfoToEdit copy the stored CTNUM value into the request
            ' serial number and PSRNM into the first RTicket.
            Call InfoToEdit(DRequest, SOpe, NumOrder, True, Nothing)
            ' Batch quantity is LastNumOrder, not the count printed; orders 3 to 5 give 3 of 5, 4
            ' of 5 and 5 of 5.
            DRequest.BatchNumOrder = NumOrder : DRequest.BatchQuantity = LastNumOrder
            DPrintingFormat.PrepareToEdit(DRequest, False)

            PrintRequest(DRequest, ps)

        Next

        EditDuplicate = True

    End Function

    ''' <summary>
    ''' Per-unit numbers: unit ii of an operation whose first number is N prints N+ii-1, and a zero
    ''' number stays zero. For link operations, units are grouped by LinkQuantity to find their main
    ''' unit. With LinkQuantity 2, units 1-2 map to main unit 1 and units 3-4 to main unit 2, which
    ''' gives the main control number NumControlTicket+tmp-1, or 0 once past the main quantity.
    ''' </summary>
    Private Sub SetNumTicketToEdit(ByVal MainSOperation As GSale.GSOperation, ByVal SOperation As GSale.GSOperation, ByVal ii As Integer)

        'Set the num of the TMP ticket to edit
        GDataGDGlobal_definst.GD.NumTicketToEdit = CInt(IIf(SOperation.NumFirstTicket <> 0, SOperation.NumFirstTicket + ii - 1, 0))
        GDataGDGlobal_definst.GD.NumControlTicketToEdit = CInt(IIf(SOperation.NumControlTicket <> 0, SOperation.NumControlTicket + ii - 1, 0))

        If GSaleGSLGlobal_definst.GSL.IsLinkOperation(SOperation.OperationType) Then
            Dim tmp As Integer
            tmp = ((ii - 1) \ SOperation.LinkQuantity) + 1
            If tmp <= MainSOperation.Quantity Then
                GDataGDGlobal_definst.GD.NumMainControlTicketToEdit = MainSOperation.NumControlTicket + tmp - 1
            Else
                GDataGDGlobal_definst.GD.NumMainControlTicketToEdit = 0
            End If
        Else
            GDataGDGlobal_definst.GD.NumMainControlTicketToEdit = 0
        End If

    End Sub

    ''' <summary>
    ''' Request code ref-ticket-control for unit NumOrder; ref 7, first ticket 100, control 500 and
    ''' unit 2 give '7-101-501'.
    ''' </summary>
    Public Function MakeRequestCode(ByRef SOperation As GSale.GSOperation, ByRef NumOrder As Short) As String
        MakeRequestCode = Trim(Str(SOperation.InternalRef)) & "-" & _
                          Trim(Str(SOperation.NumFirstTicket + NumOrder - 1)) & "-" & _
                          Trim(Str(SOperation.NumControlTicket + NumOrder - 1))
    End Function
    ''' <summary>
    ''' Same code as MakeRequestCode with '-D' appended, so a unit's duplicate never shares its
    ''' ticket's request code.
    ''' </summary>
    Public Function MakeDuplicateRequestCode(ByRef SOperation As GSale.GSOperation, ByRef NumOrder As Short) As String
        MakeDuplicateRequestCode = Trim(Str(SOperation.InternalRef)) & "-" & _
                                   Trim(Str(SOperation.NumFirstTicket + NumOrder - 1)) & "-" & _
                                   Trim(Str(SOperation.NumControlTicket + NumOrder - 1)) & "-D"
    End Function
    ''' <summary>
    ''' For one unit order, fills the request's RTicket list and more infos, plus GD's link-ticket
    ''' list and price fields. RTickets are the optional initial one, then the operation's own
    ''' (except for a ticket-number retraining cancellation), then one per linked unit for link
    ''' tickets with the -2 marker and for cautions covering this unit. Total starts at the ticket
    ''' price and grows by LinkQuantity times price for each link ticket or caution included.
    ''' </summary>
    Private Sub InfoToEdit(ByRef Request As GDevice.GRequest, ByRef sope As GSale.GSOperation, ByVal MainNumOrder As Integer, ByVal bDuplicateOnDemand As Boolean, Optional ByRef InitialRTicket As GDevice.GRTicketCode = Nothing, Optional ByVal Permission As GSDControl.PermissionView = Nothing)
        Dim SSMI As New GSale.GSSaleMoreInfo
        Dim MainPSSourceOpe As New GSale.GSOperation
        Dim ItemI As New GData.GInfoListItem
        Dim RTicket As GDevice.GRTicketCode
        Dim Total As Double
        Dim result As Boolean = True
        Dim StartDate As Date
        Dim EndDate As Date


        'Initialize RTickets Codes (permit to treat the duplicate on demand)
        Request.DeleteAllRTicketsCodes()
        ' The clearing above matters because EditTicket reuses one Request object across units;
        ' the initial RTicket, when given, always comes first.
        If Not InitialRTicket Is Nothing Then
            Call Request.RTicketsCodes.Add(InitialRTicket)
        End If

        If Not (GSaleGSLGlobal_definst.GSL.IsCancelOperation(sope.OperationType) And GDataGDGlobal_definst.GD.TicketToEdit.CRetrainingType = GData.GDeclaration.ERetrainingType.ERTCTicketNumber) Then
            'Update the RTicketCode collection
            RTicket = New GDevice.GRTicketCode
            RTicket.TicketCode = Request.TicketCode.Value
            RTicket.StartValidity = sope.StartValidityDate.Value
            RTicket.EndValidity = sope.EndValidityDate.Value
            RTicket.Price = sope.TicketPrice.Value
            RTicket.NumberOfUnit = sope.NumberOfUnit

            ' A caller-supplied permission fills the RTicket; without one, barcode cancellation
            ' ids may be read from storage instead.
            If Permission IsNot Nothing Then
                Permission.UpdateRTicket(RTicket)
            Else
                'Cancellation of a Barcode Ticket needs different Ids (UPID and Serial Number in DB)
                '   even for 1 ticket
                AddUpidInRequestForBarcodeCancellation(Request, sope, MainNumOrder, RTicket)
            End If
            Call Request.RTicketsCodes.Add(RTicket)

        End If


        Total = sope.TicketPrice.Value

        ' A new link list is created and both counters restart at 1 on every call, so nothing
        ' carries over from the previous unit.
        GDataGDGlobal_definst.GD.LinkTicketCodesToEdit = New System.Collections.Generic.List(Of GData.LinkTicketInfo)()
        GDataGDGlobal_definst.GD.NumLinkTicketCodeToEdit = 1
        GDataGDGlobal_definst.GD.NumLinkTicketLabelToEdit = 1

        ' Link tickets are listed for sales, and for cancellations whose ticket retraining type is
        ' ERTCRefNumber.
        If sope.OperationType = GSale.GDeclaration.EOperation.EOPSale Or _
            (sope.OperationType = GSale.GDeclaration.EOperation.EOPCancellation And GDataGDGlobal_definst.GD.TicketToEdit.CRetrainingType = GData.GDeclaration.ERetrainingType.ERTCRefNumber) Then
            'Update LinkTickets

            result = sope.FindFirstSOperationLinkTicket(MainPSSourceOpe, False)
            While result
                ' A link ticket applies while the unit order does not exceed its number of groups.
                ' Example: link quantity 6 with LinkQuantity 2 covers main units 1 to 3, so unit 4
                ' gets none. The division is in floating point, so quantity 5 with LinkQuantity 2
                ' still covers unit 2 (2 is at most 2.5) but not unit 3.
                If MainNumOrder <= (CDbl(MainPSSourceOpe.Quantity) / CDbl(MainPSSourceOpe.LinkQuantity)) Then
                    Dim newli As New GData.LinkTicketInfo
                    newli.Code = MainPSSourceOpe.TicketCode.Value
                    newli.CompanyCode = MainPSSourceOpe.TicketCompanyCode.Value
                    newli.Label = MainPSSourceOpe.TicketLabel.Value
                    newli.MinUnit = MainPSSourceOpe.TicketMinUnit
                    newli.Usage = MainPSSourceOpe.Usage
                    newli.Quantity = MainPSSourceOpe.LinkQuantity
                    newli.UnitPrice = MainPSSourceOpe.TicketPrice.Value
                    newli.TaxRate = MainPSSourceOpe.TaxRate.Value
                    GDataGDGlobal_definst.GD.LinkTicketCodesToEdit.Add(newli)

                    'Calcul the total price of the Sale
                    Total = Total + (MainPSSourceOpe.LinkQuantity * MainPSSourceOpe.TicketPrice.Value)

                    'Update the specific case of cancel of a LinkTicket
                    If MainPSSourceOpe.NumberOfPrinted = CInt(-2) Then
                        ' For a link ticket with the -2 marker, one RTicket is added per linked
                        ' unit. The link unit number is (MainNumOrder-1)*LinkQuantity+i, so main
                        ' unit 2 with LinkQuantity 3 gives link units 4, 5 and 6, and stored
                        ' barcode ids are read for those units.
                        Dim i, NumberOfUnit As Integer
                        For i = 1 To MainPSSourceOpe.LinkQuantity
                            RTicket = New GDevice.GRTicketCode
                            RTicket.TicketCode = MainPSSourceOpe.TicketCode.Value & Trim(Str(MainPSSourceOpe.Usage))
                            RTicket.StartValidity = MainPSSourceOpe.StartValidityDate.Value
                            RTicket.EndValidity = MainPSSourceOpe.EndValidityDate.Value
                            RTicket.Price = MainPSSourceOpe.TicketPrice.Value

                            NumberOfUnit = ((MainNumOrder - 1) * MainPSSourceOpe.LinkQuantity) + i

                            AddUpidInRequestForBarcodeCancellation(Request, MainPSSourceOpe, NumberOfUnit, RTicket)

                            Call Request.RTicketsCodes.Add(RTicket)
                        Next i
                    End If
                End If
                result = sope.FindNextSOperationLinkTicket(MainPSSourceOpe)
            End While
        End If

        'Update Cautions
        result = sope.FindFirstSOperationLinkCaution(MainPSSourceOpe)
        While result
            Dim NumFirstTicket As Integer
            ' The caution's position relative to this operation. A negative NumFirstTicket is
            ' taken as an absolute position; otherwise the difference of control numbers, or of
            ' first ticket numbers, plus one. Example: operation control 100 and caution control
            ' 102 give position 3.
            If MainPSSourceOpe.NumFirstTicket < 0 Then
                NumFirstTicket = Math.Abs(MainPSSourceOpe.NumFirstTicket)
            ElseIf GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value Then
                NumFirstTicket = MainPSSourceOpe.NumControlTicket - sope.NumControlTicket + 1
            Else
                NumFirstTicket = MainPSSourceOpe.NumFirstTicket - sope.NumFirstTicket + 1
            End If
            Dim Inter1 As Integer
            Dim Q As Short
            ' Intersects this single unit with the caution's range. Unit 4 and a caution at
            ' position 3 for 2 units give Q 1, while unit 5 gives Q 0 and adds nothing.
            CalcIntersection(MainNumOrder, 1, NumFirstTicket, CShort(Math.Abs(MainPSSourceOpe.Quantity)), Inter1, Q)
            If Q > 0 Then
                Total = Total + (MainPSSourceOpe.LinkQuantity * MainPSSourceOpe.TicketPrice.Value)
                Dim newli As New GData.LinkTicketInfo
                newli.Code = MainPSSourceOpe.TicketCode.Value
                newli.CompanyCode = MainPSSourceOpe.TicketCompanyCode.Value
                newli.Label = MainPSSourceOpe.TicketLabel.Value
                newli.MinUnit = MainPSSourceOpe.TicketMinUnit
                newli.Usage = MainPSSourceOpe.Usage
                newli.Quantity = MainPSSourceOpe.LinkQuantity
                newli.UnitPrice = MainPSSourceOpe.TicketPrice.Value
                newli.TaxRate = MainPSSourceOpe.TaxRate.Value
                GDataGDGlobal_definst.GD.LinkTicketCodesToEdit.Add(newli)

                Dim i As Integer
                ' Caution RTickets get no barcode ids, unlike link-ticket ones.
                For i = 1 To MainPSSourceOpe.LinkQuantity
                    RTicket = New GDevice.GRTicketCode
                    RTicket.TicketCode = MainPSSourceOpe.TicketCode.Value & Trim(Str(MainPSSourceOpe.Usage))
                    RTicket.StartValidity = MainPSSourceOpe.StartValidityDate.Value
                    RTicket.EndValidity = MainPSSourceOpe.EndValidityDate.Value
                    RTicket.Price = MainPSSourceOpe.TicketPrice.Value
                    Request.RTicketsCodes.Add(RTicket)
                Next i
            End If


            result = sope.FindNextSOperationLinkCaution(MainPSSourceOpe)
        End While

        ' More infos are rebuilt from scratch for each unit.
        Request.DeleteAllRMoreInfos()

        result = sope.FindFirstSSaleMoreInfo(SSMI, False, Nothing, 0)
        While result

            ' A more info applies when the unit lies within NumOrder to NumOrder+|Quantity|-1;
            ' order 2 with quantity 3 covers units 2 to 4.
            If MainNumOrder >= SSMI.NumOrder And MainNumOrder <= CShort(SSMI.NumOrder + Math.Abs(SSMI.Quantity)) - 1 Then

                'Check the Session more info if it exists.
                If CheckMoreInfoSession(SSMI, Request.StartValidityDate.Value, StartDate, EndDate) Then
                    ' A session period found for the request start date overrides the start date
                    ' on the request and in GD, and the end date of the first RTicket, so the list
                    ' must hold at least one RTicket here.
                    Request.StartValidityDate.Value = StartDate
                    GDataGDGlobal_definst.GD.StartValidityDateToEdit.Value = StartDate
                    Request.RTicketsCodes(1).EndValidity = EndDate
                End If

                'Update the Serial Number : when the ticket is printed on demand (printed after the cash register printing)
                If bDuplicateOnDemand And SSMI.Code.Value = "CTNUM" Then
                    ' CTNUM and PSRNM are copied only for on-demand duplicates, that is calls from
                    ' EditDuplicate.
                    Request.SerialNumber.Value = SSMI.Info.Value
                End If

                If bDuplicateOnDemand And SSMI.Code.Value = "PSRNM" Then
                    Dim tRtickets = Request.RTicketsCodes
                    ' Only the first RTicket receives the permission serial number.
                    If Not tRtickets Is Nothing And tRtickets.Count > 0 Then
                        Dim tRRTicket As GDevice.GRTicketCode
                        tRRTicket = tRtickets(1)
                        tRRTicket.PermissionSerialNumber = SSMI.Info.Value
                    End If
                End If
                Call Request.AddMoreInfo(SSMI.CompanyCode.Value, SSMI.Code.Value, SSMI.Info.Value)
            End If

            result = sope.FindNextSSaleMoreInfo(SSMI, False)
        End While

        ' Total, unit price and tax rate are published only after every link ticket and caution
        ' has been counted.
        GDataGDGlobal_definst.GD.PriceToEdit = Total
        GDataGDGlobal_definst.GD.UnitPrice = sope.TicketPrice.Value
        GDataGDGlobal_definst.GD.TaxRate = sope.TaxRate.Value

        ' With a second currency configured, the total is converted and formatted into
        ' PriceEUROToEdit; otherwise that field is not touched.
        If Not GDataGDGlobal_definst.GD.SecondCurrency Is Nothing Then
            Dim PriceSecondCurrency As Double
            result = GDataGDGlobal_definst.GD.MainCurrency.Convert(Total, GDataGDGlobal_definst.GD.SecondCurrency, PriceSecondCurrency)
            GDataGDGlobal_definst.GD.PriceEUROToEdit = GDataGDGlobal_definst.GD.SecondCurrency.FormatCurr(PriceSecondCurrency)
        End If
        GDataGDGlobal_definst.GD.ContractCustomerToEdit.Value = sope.ContractCustomerCode.Value
        GDataGDGlobal_definst.GD.PriceGroupToEdit.Value = sope.PriceGroupCode.Value

    End Sub
    'Description: Find the support to print the duplicate ticket
    'Created : 3.6.1
    Public Function FindDuplicateSSaleSupport(ByRef SOpe As GSale.GSOperation, ByRef SSaleSupport As GSale.GSSaleSupport) As Boolean
        ' Fills the caller's SSaleSupport with printer codes, support code and paper source from
        ' the ticket company's duplicate support (the cancellation duplicate support for
        ' cancellations). It clears Duplicate, so EditTicket would not ask for a duplicate of it.
        ' Returns False, leaving SSaleSupport unchanged, when the company, the support code or a
        ' valid print support is missing.
        Dim Company As GData.GCompany
        Dim DSupportCode As String
        Dim PS As GData.GPrintSupport

        Company = GData.GDataProxy.GetCompany(SOpe.TicketCompanyCode.Value)

        If Company Is Nothing Then
            Return False
        Else

            DSupportCode = CStr(IIf(GSaleGSLGlobal_definst.GSL.IsCancelOperation(SOpe.OperationType), Company.CDuplicateSupport_Code.Value, Company.DuplicateSupport_Code.Value))
            If DSupportCode = "" Then
                Return False
            Else

                PS = GData.GPrintSupport.FindValidPrintSupport(SOpe.TicketCompanyCode.Value, DSupportCode, GDevice.GDeclaration.SupportTypeEnum.EPrintSupport)
                If PS Is Nothing Then
                    Return False
                Else

                    SSaleSupport.LocalPrinterCode = PS.Printer.LocalPrinterCode
                    SSaleSupport.DistantPrinterCode = PS.Printer.DistantPrinterCode
                    SSaleSupport.SupportCode.Value = PS.Support.Code.Value
                    SSaleSupport.PaperSource = PS.PrinterSource.Value
                    SSaleSupport.Duplicate.Value = False

                    Return True
                End If

            End If

        End If


    End Function

    'Description: Add a New TmpTicket in the TmpTicket collection of GData
    'Created : 4.0
    Public Function AddNewTmpTicket(ByRef tmpTicket As GTmpTicket) As Boolean
        ' Inserts one TmpTicket row from CodeUnit and Label, with each value rendered through
        ' VBtoSQL.
        Dim Req As String
        Dim result As String

        Req = "INSERT INTO TmpTicket (CodeUnit,Label)"
        Req = Req & " VALUES (" & tmpTicket.CodeUnit.VBtoSQL
        Req = Req & "," & tmpTicket.Label.VBtoSQL
        Req = Req & ")"

        ' The ExecuteQuery result goes through a String and back to Boolean. On failure, the GD
        ' error gets class, method and unit code before False is returned.
        result = CStr(GGlobal.MDB.ExecuteQuery(Req))
        If Not CBool(result) Then
            GDataGDGlobal_definst.GD.Error.[Class] = "GMSale"
            GDataGDGlobal_definst.GD.Error.Method = "AddNewTmpTicket"
            GDataGDGlobal_definst.GD.Error.Info = tmpTicket.CodeUnit.Value
        End If

        AddNewTmpTicket = CBool(result)

    End Function
    'Description: Delete all TmpTicket in the TmpTicket collection of GData
    'Created : 4.0
    Public Function DeleteAllTmpTicket() As Boolean

        ' Deletes every TmpTicket row; the result is that of ExecuteQuery.
        DeleteAllTmpTicket = CBool(GGlobal.MDB.ExecuteQuery("Delete From TmpTicket"))

    End Function

    'Description: Add or update a operation in a runnig sale
    'Created : 4.0
    Public Function AddNewUpdateSOperation(ByRef s As GSale.GSOperation, ByVal Mode As GDeclaration.EAddNewUpdateSOperation, ByVal GCommit As Boolean) As Boolean

        ' Copies into a fresh GSOperation only the fields that matter for the operation type, then
        ' adds or updates it with the caller's commit flag. ExternalRef is copied for every type.
        ' Fields not listed for a type stay at their defaults in the stored row, so a field added
        ' to GSOperation must be copied here to be saved.
        Dim NewSOpe As New GSale.GSOperation

        NewSOpe.ExternalRef.Value = s.ExternalRef.Value


        Select Case s.OperationType
            Case GSale.GDeclaration.EOperation.EOPStar
                NewSOpe.InternalRef = s.InternalRef
                NewSOpe.TransactionCode = s.TransactionCode
                NewSOpe.OperationType = s.OperationType
                NewSOpe.TicketCompanyCode.Value = s.TicketCompanyCode.Value
                NewSOpe.ContractCustomerCode.Value = s.ContractCustomerCode.Value
                NewSOpe.Voucher.Value = s.Voucher.Value
                NewSOpe.Label.Value = s.Label.Value
                NewSOpe.Amount.Value = s.Amount.Value
                NewSOpe.Amountlabel.Value = s.Amountlabel.Value

            Case GSale.GDeclaration.EOperation.EOPSale, _
                 GSale.GDeclaration.EOperation.EOPCancellation, _
                 GSale.GDeclaration.EOperation.EOPSaleNotCounted, _
                 GSale.GDeclaration.EOperation.EOPAutomaticReturn, _
                 GSale.GDeclaration.EOperation.EOPAutomaticReturnNotCounted, _
                 GSale.GDeclaration.EOperation.EOPCancellationNotCounted, _
                 GSale.GDeclaration.EOperation.EOPAutomaticReturnCancellation, _
                 GSale.GDeclaration.EOperation.EOPAutomaticReturnCancellationNotCounted

                NewSOpe.InternalRef = s.InternalRef
                NewSOpe.TransactionCode = s.TransactionCode
                NewSOpe.CashDeskCode.Value = s.CashDeskCode.Value
                NewSOpe.CashDeskModelCode.Value = s.CashDeskModelCode.Value
                NewSOpe.UserCode.Value = s.UserCode.Value
                NewSOpe.OperationType = s.OperationType
                NewSOpe.TicketCompanyCode.Value = s.TicketCompanyCode.Value
                NewSOpe.TicketCode.Value = s.TicketCode.Value
                NewSOpe.TicketMinUnit = s.TicketMinUnit
                NewSOpe.Usage = s.Usage
                NewSOpe.TicketLabel.Value = s.TicketLabel.Value
                NewSOpe.Quantity = s.Quantity
                ' The main currency code always comes from GD rather than from s, and
                ' CurrencyTicketPrice is taken from TicketPrice.
                NewSOpe.MainCurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value 'log ticket
                NewSOpe.TicketPrice.Value = s.TicketPrice.Value 'log ticket
                NewSOpe.Amount.Value = s.Amount.Value 'log ticket
                NewSOpe.CurrencyCode.Value = s.CurrencyCode.Value
                NewSOpe.CurrencyTicketPrice.Value = s.TicketPrice.Value
                NewSOpe.CurrencyAmount.Value = s.CurrencyAmount.Value
                NewSOpe.TaxRate.Value = s.TaxRate.Value
                NewSOpe.DiscountRate.Value = s.DiscountRate.Value
                NewSOpe.PriceGroupCode.Value = s.PriceGroupCode.Value
                NewSOpe.ContractCustomerCode.Value = s.ContractCustomerCode.Value
                NewSOpe.Voucher.Value = s.Voucher.Value
                NewSOpe.ClientCompanyCode.Value = s.ClientCompanyCode.Value
                NewSOpe.ClientCode.Value = s.ClientCode.Value
                NewSOpe.OrderCompanyCode.Value = s.OrderCompanyCode.Value
                NewSOpe.OrderCode.Value = s.OrderCode.Value
                NewSOpe.StartValidityDate.Value = s.StartValidityDate.Value
                NewSOpe.EndValidityDate.Value = s.EndValidityDate.Value
                NewSOpe.Deposit.Value = s.Deposit.Value
                NewSOpe.NumFirstTicket = s.NumFirstTicket
                NewSOpe.NumControlTicket = s.NumControlTicket
                NewSOpe.NumberOfPrinted = s.NumberOfPrinted
                NewSOpe.NumberOfDuplicate = s.NumberOfDuplicate
                NewSOpe.Label.Value = s.Label.Value
                NewSOpe.Amountlabel.Value = s.Amountlabel.Value

                ' MainInternalRef and LinkQuantity are kept only for link operations; other types
                ' store defaults.
                If GSaleGSLGlobal_definst.GSL.IsLinkOperation(s.OperationType) Then
                    NewSOpe.MainInternalRef = s.MainInternalRef
                    NewSOpe.LinkQuantity = s.LinkQuantity
                End If

                NewSOpe.NumberOfUnit = s.NumberOfUnit
                NewSOpe.CautionInternalRef = s.CautionInternalRef
                NewSOpe.IsAlreadyStored.Value = s.IsAlreadyStored.Value

            Case GSale.GDeclaration.EOperation.EOPPayment, _
                 GSale.GDeclaration.EOperation.EOPChange

                NewSOpe.InternalRef = s.InternalRef
                NewSOpe.TransactionCode = s.TransactionCode
                NewSOpe.OperationType = s.OperationType
                NewSOpe.PaymentTypeCode.Value = s.PaymentTypeCode.Value
                NewSOpe.MainCurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
                NewSOpe.Amount.Value = s.Amount.Value
                NewSOpe.Difference.Value = s.Difference.Value
                NewSOpe.CurrencyCode.Value = s.CurrencyCode.Value
                NewSOpe.CurrencyAmount.Value = s.CurrencyAmount.Value
                NewSOpe.TicketCompanyCode.Value = s.TicketCompanyCode.Value
                NewSOpe.ContractCustomerCode.Value = s.ContractCustomerCode.Value
                NewSOpe.Voucher.Value = s.Voucher.Value
                NewSOpe.ClientCompanyCode.Value = s.ClientCompanyCode.Value
                NewSOpe.ClientCode.Value = s.ClientCode.Value
                NewSOpe.OrderCompanyCode.Value = s.OrderCompanyCode.Value
                NewSOpe.OrderCode.Value = s.OrderCode.Value
                NewSOpe.Label.Value = s.Label.Value
                NewSOpe.Amountlabel.Value = s.Amountlabel.Value
                NewSOpe.TicketLabel.Value = s.TicketLabel.Value 'Log Ticket

            ' A cash pick-up stores only ExternalRef and the main currency code; even InternalRef
            ' is not copied.
            Case GSale.GDeclaration.EOperation.EOPCashPu
                NewSOpe.MainCurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value

        End Select

        ' In add mode, the company, cash-state ref and operation date set by AddNew are copied
        ' back to s. In update mode they go from s into the copy before Update.
        If Mode = GDeclaration.EAddNewUpdateSOperation.EAddNewMode Then
            AddNewUpdateSOperation = NewSOpe.AddNew(GCommit)
            s.CompanyCode.Value = NewSOpe.CompanyCode.Value
            s.SCashState_InternalRef.Value = NewSOpe.SCashState_InternalRef.Value
            s.OperationDate.Value = NewSOpe.OperationDate.Value
        Else
            NewSOpe.CompanyCode.Value = s.CompanyCode.Value
            NewSOpe.SCashState_InternalRef.Value = s.SCashState_InternalRef.Value
            NewSOpe.OperationDate.Value = s.OperationDate.Value
            AddNewUpdateSOperation = NewSOpe.Update(GCommit)
        End If

    End Function

    ''' <summary>
    ''' Add a more info to a SOperation 
    ''' </summary>
    ''' <param name="SOperation"></param>
    ''' <param name="GCommit"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Public Function AddNewMoreInfoSystem(ByRef SOperation As GSale.GSOperation, ByRef GCommit As Boolean) As Boolean

        ' Stores the pending more infos (MoreInfoCodes with their MoreInfoValues) on an operation.
        ' Payment operations get payment more infos, skipping CTNUM; other operations get sale
        ' more infos at order 1 with quantity 1 and the store flag from MoreInfoStores. Empty
        ' values are skipped. The result is that of the last add attempted, and False when
        ' MoreInfoCodes is Nothing or nothing was added.
        Dim Retour As Boolean
        Dim PaymentMoreInfo As GSale.GSPaymentMoreInfo
        Dim MIKey As String
        Dim SMIKey As String

        If Not MoreInfoCodes Is Nothing Then

            If GSaleGSLGlobal_definst.GSL.IsPaymentOperation(SOperation.OperationType) Then

                For Each MIKey In MoreInfoCodes
                    If MoreInfoValues.Item(MIKey).Value <> "" Then
                        If MIKey <> "CTNUM" Then
                            PaymentMoreInfo = New GSale.GSPaymentMoreInfo
                            PaymentMoreInfo.CompanyCode.Value = SOperation.TicketCompanyCode.Value
                            PaymentMoreInfo.Code.Value = MIKey
                            PaymentMoreInfo.Info.Value = MoreInfoValues.Item(MIKey).Value
                            Retour = SOperation.AddNewSPaymentMoreInfo(PaymentMoreInfo, GCommit)
                        End If
                    End If
                Next

            Else

                For Each SMIKey In MoreInfoCodes
                    If MoreInfoValues.Item(SMIKey).Value <> "" Then
                        Dim SSMI As New GSale.GSSaleMoreInfo
                        SSMI.CompanyCode.Value = SOperation.TicketCompanyCode.Value
                        SSMI.Code.Value = SMIKey
                        SSMI.Info.Value = MoreInfoValues.Item(SMIKey).Value
                        SSMI.NumOrder = 1
                        SSMI.Quantity = 1
                        If SSMI.Info.Value = "" Then
                            SSMI.Store.Value = False
                        Else
                            SSMI.Store.Value = CBool(MoreInfoStores.Item(SMIKey))
                        End If
                        Retour = SOperation.AddNewSSaleMoreInfo(SSMI, GCommit)
                    End If
                Next
            End If
        End If

        AddNewMoreInfoSystem = Retour

    End Function

#Region "Editing"

    ''' <summary>
    ''' Builds and runs the compact invoicing report. It chooses the report file (a company-specific
    ''' copy if present), sets printer, copies and title, fills numbered formulas with group-53
    ''' captions and values, and sets parameters. It then fills each subreport's formulas and
    ''' connection, selects the transaction's operations and runs the report. The return value is
    ''' the result of the account-code query, the last lookup made.
    ''' </summary>
    Private Function EditInvoicingLight(ByRef NumInvoice As Integer, ByRef TransactionCode As Integer, ByRef ContractCustomer As GData.GContractCustomer, ByVal destination As GUI.GReportViewer.DestinationEnum, ByRef SClient As GSClient) As Boolean

        Dim Retour As Boolean
        Dim Source As String = ""
        Dim NbrLines As Integer
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim SIndex As Short
        Dim Label As String
        Dim DSS As String
        Dim PPSeparator As String
        Dim AmountTTC As Double
        Dim AmountEUR As Double
        Dim C As New GData.GCompany
        Dim ReportFileName As String = ""
        Dim Path As String = ""

        ' DSS is the current date in reversed database form and becomes part of the invoice number
        ' formula.
        DSS = GBasic.GBDate.FormatDateRevDB(Now)

        ' Label keeps the text of CStr(Now) before its first space and PPSeparator the text after
        ' it, which relies on the current culture putting a space between date and time.
        Label = CStr(Now)
        SIndex = CShort(InStr(Label, " "))
        Label = Left(Label, SIndex - 1)

        PPSeparator = CStr(Now)
        PPSeparator = Right(PPSeparator, Len(PPSeparator) - SIndex)


        CRInvoicing = New GUI.GReportDoc

        Retour = GDataGDGlobal_definst.GD.FindCompany(GGlobal.UI.CompanyCode, C)

        ' Default file is the SSInvoicing design under DesignReport; AnalyzePath splits the
        ' configured path into folder and file name.
        Call GGlobal.Config.ReadString("Invoicing", "ReportSmall", "DesignReport\SSInvoicing.rpt", ReportFileName, False)
        Call GBasicGBGlobal_definst.GB.AnalyzePath(ReportFileName, Path, Source)

        ' A file named company_file in the same folder replaces the default when it exists;
        ' company C1 with SSInvoicing.rpt looks for C1_SSInvoicing.rpt.
        If Dir(GBasicGBGlobal_definst.GB.G7Path & "\" & Path & "\" & GGlobal.UI.CompanyCode.Value & "_" & Source) <> "" Then
            ReportFileName = Path & "\" & GGlobal.UI.CompanyCode.Value & "_" & Source
        End If
        CRInvoicing.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & ReportFileName

        CRInvoicing.Destination = destination
        CRInvoicing.WindowState = System.Windows.Forms.FormWindowState.Maximized
        ' Main report connection uses the fixed DSN GCashState with the GB user and password; each
        ' subreport below sets its own after SubreportToChange.
        CRInvoicing.Connect = "DSN=" & "GCashState" _
                                & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                                & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"

        Dim PrinterName As String
        ' An empty name from FindIWinPrinter keeps the report's own printer setting.
        PrinterName = GDeviceGDevGlobal_definst.GDev.FindIWinPrinter()
        With CRInvoicing
            If PrinterName <> "" Then .PrinterName = PrinterName
        End With
        ' Copy count comes from configuration InvoicingCopies.
        CRInvoicing.CopiesToPrinter = CShort(GGlobal.SConfig.InvoicingCopies)

        CRInvoicing.Destination = destination

        ' Captions come from message group 53 and pass through VBtoCR before being placed in
        ' quoted formula text. The invoice number formula below joins its caption, DSS, the
        ' cash-state file name minus its last four characters, and NumInvoice.
        CRInvoicing.ReportTitle = GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.ESITitle))
        CRInvoicing.WindowTitle = GBasicGBGlobal_definst.GB.VBtoCR(CRInvoicing.ReportTitle)

        ' FormulaFields(0)
        CRInvoicing.FFormulas(0) = "FRHNumber='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.ESINumber)) & " " & DSS & "-" & GBasicGBGlobal_definst.GB.VBtoCR(Mid(GSaleGSLGlobal_definst.GSL.SCashState.GetFileNameWithOutPath, 1, Len(GSaleGSLGlobal_definst.GSL.SCashState.GetFileNameWithOutPath) - 4)) & "-" & CStr(NumInvoice) & "'"

        ' FormulaFields(1)
        CRInvoicing.FFormulas(1) = "FRHEdit='" & GGlobal.UI.CompanyLabel.VBtoCR & "'"

        ' FormulaFields(2)
        CRInvoicing.FFormulas(2) = "FRHNow='" & Label & " " & PPSeparator & "'"

        ' FormulaFields(3)
        CRInvoicing.FFormulas(3) = "FVoucher='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.ESINVoucher)) & "'"

        ' FormulaFields(4)
        CRInvoicing.FFormulas(4) = "FPHTicketLabel='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.ESITicketLabel)) & "'"

        ' FormulaFields(5)
        CRInvoicing.FFormulas(5) = "FPHTax='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.ESITax)) & "'"

        ' FormulaFields(6)
        CRInvoicing.FFormulas(6) = "FPHUnitPrice='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.ESIUnitPrice)) & "'"

        ' FormulaFields(7)
        CRInvoicing.FFormulas(7) = "FPHQuantity='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.ESIQuantity)) & "'"

        ' FormulaFields(8)
        If C.UseTax.Value Then
            ' Amount captions switch to the no-tax texts when the company does not use tax.
            CRInvoicing.FFormulas(8) = "FPHAmount='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.ESIAmount)) & "'"
        Else
            CRInvoicing.FFormulas(8) = "FPHAmount='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.ESIAmountNoTax)) & "'"
        End If

        ' FormulaFields(9)
        If Not ContractCustomer Is Nothing AndAlso ContractCustomer.OrderEntry.Value Then
            ' The voucher caption is assigned only for a contract customer with order entry;
            ' otherwise formula 9 is left unset.
            CRInvoicing.FFormulas(9) = "FRFVoucher='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.ESIVoucher)) & "'"
        End If

        ' FormulaFields(10)
        If C.UseTax.Value Then
            CRInvoicing.FFormulas(10) = "FRFTotalAmount='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.ESITotalAmount)) & "'"
        Else
            CRInvoicing.FFormulas(10) = "FRFTotalAmount='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.ESITotalAmountNoTax)) & "'"
        End If

        ' FormulaFields(11)
        CRInvoicing.FFormulas(11) = "FRFTax='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFGTaxAmount)) & "'"

        ' FormulaFields(12)
        CRInvoicing.FFormulas(12) = "FRFTotalAmountHT='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFGAmountHT)) & "'"

        ' FormulaFields(13)
        CRInvoicing.FFormulas(13) = "FRFPaymentType='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.ESIPaymentType)) & "'"

        ' FormulaFields(14)
        CRInvoicing.FFormulas(14) = "FFormat='" & GDataGDGlobal_definst.GD.MainCurrency.CFormat.Value & "'"

        ' FormulaFields(15)
        CRInvoicing.FFormulas(15) = "FF='" & GDataGDGlobal_definst.GD.MainCurrency.CFormat.Value & "'"

        ' FormulaFields(16)
        Source = GDataGDGlobal_definst.GD.MainCurrency.CodeAlpha.VBtoCR
        ' With WithBlank, a space goes after a leading symbol or before a trailing one;
        ' symbol-first 'EUR' becomes 'EUR ' so amounts read 'EUR 10'.
        If GDataGDGlobal_definst.GD.MainCurrency.WithBlank.Value = True Then
            If GDataGDGlobal_definst.GD.MainCurrency.SymbolFirst.Value = True Then
                Source = Source & " "
            Else
                Source = " " & Source
            End If
        End If
        CRInvoicing.FFormulas(16) = "CodeAlpha='" & Source & "'"

        ' FormulaFields(17)
        CRInvoicing.FFormulas(17) = "FRFComment='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.ESIComment)) & "'"

        ' FormulaFields(18)
        CRInvoicing.FFormulas(18) = "FComment='" & SClient.Comment.VBtoCR & "'"

        ' FormulaFields(19)
        CRInvoicing.FFormulas(19) = "FGCust='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFGClient)) & "'"

        ' Fills AmountTTC in the main currency and AmountEUR in the second currency for the whole
        ' transaction.
        GSaleGSLGlobal_definst.GSL.CalculateAmount(TransactionCode, GDataGDGlobal_definst.GD.MainCurrency, GDataGDGlobal_definst.GD.SecondCurrency, AmountTTC, AmountEUR, True, True)

        'FormulaFields(20)
        Source = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(AmountTTC, True)
        ' The total is formatted by the main currency before being written into the formula.
        CRInvoicing.FFormulas(20) = "FRFTotalTTC ='" & GBasicGBGlobal_definst.GB.VBtoCR(Source) & "'"

        'FormulaFields(21)
        If Not GDataGDGlobal_definst.GD.SecondCurrency Is Nothing Then
            ' The second-currency total is set only when a second currency is configured.
            Source = GDataGDGlobal_definst.GD.SecondCurrency.FormatCurrency(AmountEUR, True)
            CRInvoicing.FFormulas(21) = "FRFTotalEuro ='" & GBasicGBGlobal_definst.GB.VBtoCR(Source) & "'"
        End If

        ' Formulas(22)
        CRInvoicing.Formulas(22) = "FSymbolPlace='" & IIf(GDataGDGlobal_definst.GD.MainCurrency.SymbolFirst.Value, "Before", "After") & "'"

        ' ParameterFields(0)
        CRInvoicing.ParameterFields(0) = "PTransaction;" & CStr(TransactionCode) & ";TRUE"

        ' ParameterFields(1)
        CRInvoicing.ParameterFields(1) = "PAccountCode;''" & ";TRUE"

        ' ParameterFields(2)
        CRInvoicing.ParameterFields(2) = "PUseTax;" & CStr(C.UseTax.Value) & ";TRUE"

        ' ParameterFields(3)
        CRInvoicing.ParameterFields(3) = "PShowKCNum;" & IIf(GGlobal.SConfig.InvoicingWithKCNum, "TRUE", "FALSE") & ";TRUE"
        ' PAccountCode starts as an empty string and is replaced by the cash-desk model's
        ' Account_Code when the query returns a row.
        Dim AccountCode As New GBasic.GBString
        Source = "SELECT Account_Code FROM CashDeskModel WHERE CompanyCode" & GGlobal.UI.CompanyCode.VBtoSQLEgal
        Source = Source & " AND Account_CompanyCode" & GGlobal.UI.CompanyCode.VBtoSQLEgal
        Source = Source & " AND Code" & GGlobal.UI.CashDeskModel.Code.VBtoSQLEgal
        ' Retour now holds this query's result, which becomes the method's return value.
        Retour = GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Source, RS, NbrLines)

        If Retour Then
            If NbrLines <> 0 Then
                AccountCode.Value = Trim(CStr(RS.rdoColumns("Account_Code").Value))
                CRInvoicing.ParameterFields(1) = "PAccountCode;" & AccountCode.Value & ";TRUE"
            End If
            Call RS.Close()
        End If

        ' SubReports formulas
        ' Common fields of SR addresses
        '  From SSRCustomer to SSRDelivery -> Idem fields
        CRInvoicing.SubreportToChange = "Coordonnées1"
        ' SubreportToChange sets which report part the following FFormulas and Connect calls
        ' address; as with each subreport below, the first slots are set to empty text before the
        ' client address fields go in.
        For SIndex = 0 To 5
            CRInvoicing.FFormulas(SIndex) = "''"
        Next
        CRInvoicing.FFormulas(0) = "FRHName='" & SClient.Name.VBtoCR & "'"
        CRInvoicing.FFormulas(1) = "FRHAdress1='" & SClient.Address1.VBtoCR & "'"
        CRInvoicing.FFormulas(2) = "FRHAdress2='" & SClient.Address2.VBtoCR & "'"
        CRInvoicing.FFormulas(3) = "FRHAdress3='" & SClient.Address3.VBtoCR & "'"
        CRInvoicing.FFormulas(4) = "FRHPostCode='" & SClient.PostCode.VBtoCR & "'"
        CRInvoicing.FFormulas(5) = "FRHTown='" & SClient.Town.VBtoCR & "'"

        CRInvoicing.Connect = "DSN=" & "GCashState" _
                    & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                    & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"

        ' SR Payments (older but linked to the report, no mod)
        CRInvoicing.SubreportToChange = IPayment
        ' The payment subreport gets only a connection, no formulas.
        CRInvoicing.Connect = "DSN=" & "GCashState" _
                    & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                    & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"

        ' SR Tax
        CRInvoicing.SubreportToChange = "TabTax"
        For SIndex = 0 To 2
            CRInvoicing.FFormulas(SIndex) = "''"
        Next
        CRInvoicing.FFormulas(0) = "FRHAmountHT='" & GGlobal.MMessage.FindMessage(53, ESInvoicing.ESSIAmountHT) & "'"
        CRInvoicing.FFormulas(1) = "FRHTax='" & GGlobal.MMessage.FindMessage(53, ESInvoicing.ESSITax) & "'"
        CRInvoicing.FFormulas(2) = "FRHAmountTax='" & GGlobal.MMessage.FindMessage(53, ESInvoicing.ESSIAmountTax) & "'"

        CRInvoicing.Connect = "DSN=" & "GCashState" _
                    & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                    & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"

        ' SR BankAccount
        CRInvoicing.SubreportToChange = "BankAccount"
        For SIndex = 0 To 2
            CRInvoicing.FFormulas(SIndex) = "''"
        Next
        CRInvoicing.FFormulas(0) = "FRFRIB='" & GGlobal.MMessage.FindMessage(53, ESInvoicing.ESSIRIB) & "'"
        CRInvoicing.FFormulas(1) = "FRFHome='" & GGlobal.MMessage.FindMessage(53, ESInvoicing.ESSIHome) & "'"
        CRInvoicing.FFormulas(2) = "FRFOwner='" & GGlobal.MMessage.FindMessage(53, ESInvoicing.ESSIOwner) & "'"

        ' The BankAccount subreport is the one part that connects through GD's own DSN instead of
        ' GCashState.
        CRInvoicing.Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN _
                    & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                    & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"


        ' The KCNum subreport receives only a connection.
        CRInvoicing.SubreportToChange = IKCNum

        CRInvoicing.Connect = "DSN=" & "GCashState" _
                    & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                    & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"

        ' An empty name goes back to the main report before the selection formula and the run.
        CRInvoicing.SubreportToChange = ""
        ' Keeps only operations of the listed type codes within this transaction; EditInvoicing
        ' uses the same literal list.
        CRInvoicing.SelectionFormula = "{SOperation.OperationType} in [0, 10, 8, 9, 11, 12, 4, 7] AND" _
                                    & "{SOperation.TransactionCode} = " & CStr(TransactionCode)
        ' Action is set only after all formulas, parameters and subreports are in place; unlike
        ' EditInvoicing, no On Error guard surrounds it here.
        CRInvoicing.Action = 1

        EditInvoicingLight = Retour
    End Function

    '   Description: Edit the invoicing
    '   Created : 3.0
    '   Modified: 4.0 - Prepare and Select the customer address and the client address
    '   Modified: 3.6.3
    '   Modified: 3.6.1
    '   Modified: 3.5.4
    Public Function EditInvoicing(ByRef NumInvoice As Integer, ByRef TransactionCode As Integer, ByRef ContractCustomer As GData.GContractCustomer, ByRef destination As GUI.GReportViewer.DestinationEnum, ByRef SClient As GSClient) As Boolean
        ' Builds the full invoicing report, or hands off to EditInvoicingLight when
        ' InvoicingPrintingQuality is not normal quality. While an order is being modified, title
        ' and number captions change, the number omits transaction and invoice numbers, and the
        ' account subreport and payment caption are skipped. Tax captions, tax subreports and the
        ' report file depend on the company's UseTax. Errors from running the report are
        ' suppressed, and True is returned.
        Dim C As New GData.GCompany
        Dim Retour As Boolean
        Dim Source As String
        Dim Account As New GData.GAccount
        Dim Str As String = ""
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim DVDate As New GBasic.GBDate
        Dim DVAmount As New GBasic.GBDouble
        Dim SIndex As Short
        Dim NbrLines As Integer
        Dim DVAccountCode As GBasic.GBString
        Dim AmountTTC As Double
        Dim AmountEUR As Double

        Dim CurrencyLabel As String = ""

        ' C supplies UseTax for the choices below and, in the company subreport, the seller's
        ' name, address and legal fields.
        Retour = GDataGDGlobal_definst.GD.FindCompany(GGlobal.UI.CompanyCode, C)

        If GGlobal.SConfig.InvoicingPrintingQuality <> GDeclaration.EInvoicingReportType.EIRTNormalQuality Then
            EditInvoicing = EditInvoicingLight(NumInvoice, TransactionCode, ContractCustomer, destination, SClient)
            Exit Function
        End If

        CRInvoicing = New GUI.GReportDoc()
        Dim PrinterName As String
        PrinterName = GDeviceGDevGlobal_definst.GDev.FindIWinPrinter()
        With CRInvoicing
            If PrinterName <> "" Then .PrinterName = PrinterName
        End With
        CRInvoicing.CopiesToPrinter = CShort(GGlobal.SConfig.InvoicingCopies)

        ' Title and number caption switch to their order texts while SMOrder.ModifyingOrder is
        ' true.
        CRInvoicing.ReportTitle = GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, CInt(IIf(GGlobal.SMOrder.ModifyingOrder(), ESInvoicing.EFOrderTitle, ESInvoicing.EFTitle))))
        CRInvoicing.WindowTitle = GBasicGBGlobal_definst.GB.VBtoCR(CRInvoicing.ReportTitle)

        ' FormulaFields(0)
        Source = "FFormat='" & GDataGDGlobal_definst.GD.MainCurrency.CFormat.Value & "'"
        CRInvoicing.FFormulas(0) = Source

        ' FormulaFields(1)
        CurrencyLabel = GDataGDGlobal_definst.GD.MainCurrency.CodeAlpha.VBtoCR
        If GDataGDGlobal_definst.GD.MainCurrency.WithBlank.Value = True Then
            If GDataGDGlobal_definst.GD.MainCurrency.SymbolFirst.Value = True Then
                CurrencyLabel = CurrencyLabel & " "
            Else
                CurrencyLabel = " " & CurrencyLabel
            End If
        End If

        CRInvoicing.FFormulas(1) = "FCodeAlpha='" & CurrencyLabel & "'"

        ' FormulaFields(2)
        CRInvoicing.FFormulas(2) = "FQFormat='###,###,##'"

        ' FormulaFields(3)
        CRInvoicing.FFormulas(3) = "FNumFac='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, CInt(IIf(GGlobal.SMOrder.ModifyingOrder(), ESInvoicing.EFOrder, ESInvoicing.EFNumFac)))) & "'"

        ' FormulaFields(4)
        CRInvoicing.FFormulas(4) = "FGDate='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFGDate)) & "'"

        ' FormulaFields(5)
        CRInvoicing.FFormulas(5) = "FGRef ='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFGRef)) & "'"

        ' FormulaFields(6)
        CRInvoicing.FFormulas(6) = "FGContractCust='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFGContractCust)) & "'"

        ' FormulaFields(7)
        CRInvoicing.FFormulas(7) = "FGClient='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFGClient)) & "'"

        ' FormulaFields(8)
        CRInvoicing.FFormulas(8) = "FGPage='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFGPage)) & "'"


        ' Formulas 9 to 14 carry customer and client type, code and name from SClient.
        CRInvoicing.FFormulas(9) = "FCustomerType='" & GBasicGBGlobal_definst.GB.VBtoCR(SClient.CustomerType.Value) & "'"
        CRInvoicing.FFormulas(10) = "FCustomerCode='" & GBasicGBGlobal_definst.GB.VBtoCR(SClient.CustomerCode.Value) & "'"
        CRInvoicing.FFormulas(11) = "FCustomerName='" & GBasicGBGlobal_definst.GB.VBtoCR(SClient.CustomerName.Value) & "'"

        CRInvoicing.FFormulas(12) = "FClientType='" & GBasicGBGlobal_definst.GB.VBtoCR(SClient.ClientType.Value) & "'"
        CRInvoicing.FFormulas(13) = "FClientCode='" & GBasicGBGlobal_definst.GB.VBtoCR(SClient.ClientCode.Value) & "'"
        CRInvoicing.FFormulas(14) = "FClientName='" & GBasicGBGlobal_definst.GB.VBtoCR(SClient.ClientName.Value) & "'"

        ' FormulaFields(15)
        CRInvoicing.FFormulas(15) = "FDRef='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFDRef)) & "'"

        ' FormulaFields(16)
        CRInvoicing.FFormulas(16) = "FDLabel='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFDLabel)) & "'"

        ' FormulaFields(17)
        CRInvoicing.FFormulas(17) = "FDNum='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFDNum)) & "'"

        ' FormulaFields(18)
        CRInvoicing.FFormulas(18) = "FDStart='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFdVoucher)) & "'"

        ' FormulaFields(19)
        CRInvoicing.FFormulas(19) = "FDEnd='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFDAccDate)) & "'"

        ' FormulaFields(20)
        CRInvoicing.FFormulas(20) = "FDQty='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFDQty)) & "'"

        ' FormulaFields(21)
        If C.UseTax.Value Then
            CRInvoicing.FFormulas(21) = "FDPU='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFDPU)) & "'"
        Else
            CRInvoicing.FFormulas(21) = "FDPU='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFDPUNoTax)) & "'"
        End If

        ' FormulaFields(22)
        If C.UseTax.Value Then
            ' Without tax, formulas 22, 24 and 25 are not assigned.
            CRInvoicing.FFormulas(22) = "FDTax='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFDTax)) & "'"
        End If

        ' FormulaFields(23)
        If C.UseTax.Value Then
            CRInvoicing.FFormulas(23) = "FDAmount='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFDAmount)) & "'"
        Else
            CRInvoicing.FFormulas(23) = "FDAmount='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFDAmountNoTax)) & "'"
        End If

        ' FormulaFields(24) & 25
        If C.UseTax.Value Then
            CRInvoicing.FFormulas(24) = "FGAmountHT='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFGAmountHT)) & "'"
            CRInvoicing.FFormulas(25) = "FGTaxAmount='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFGTaxAmount)) & "'"
        End If
        If C.UseTax.Value Then
            CRInvoicing.FFormulas(26) = "FGTotal ='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFGTotal)) & "'"
        Else
            CRInvoicing.FFormulas(26) = "FGTotal ='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFGTotalNoTax)) & "'"
        End If

        Source = GBasic.GBDate.FormatDateRevDB(Now)
        ' Invoice number: reversed date, cash-state file name minus its last four characters,
        ' transaction and invoice number, each joined by '-'. During order modification only date
        ' and file name are used. Both forms end with a space.
        If Not GGlobal.SMOrder.ModifyingOrder Then
            CRInvoicing.FFormulas(27) = "FNumFacV='" & GBasicGBGlobal_definst.GB.VBtoCR(Source) & "-" & GBasicGBGlobal_definst.GB.VBtoCR(Mid(GSaleGSLGlobal_definst.GSL.SCashState.GetFileNameWithOutPath, 1, Len(GSaleGSLGlobal_definst.GSL.SCashState.GetFileNameWithOutPath) - 4)) & "-" & CStr(TransactionCode) & "-" & CStr(NumInvoice) & " '"
        Else
            CRInvoicing.FFormulas(27) = "FNumFacV='" & GBasicGBGlobal_definst.GB.VBtoCR(Source) & "-" & GBasicGBGlobal_definst.GB.VBtoCR(Mid(GSaleGSLGlobal_definst.GSL.SCashState.GetFileNameWithOutPath, 1, Len(GSaleGSLGlobal_definst.GSL.SCashState.GetFileNameWithOutPath) - 4)) & " '"
        End If

        ' FormulaFields(28) - Global
        CRInvoicing.FFormulas(28) = "FNumOrderV='" & GBasicGBGlobal_definst.GB.VBtoCR(SClient.OrderCode.Value) & "'"

        ' FormulaFields(29)
        DVDate.Value = Now
        ' DateFormatString renders the current date for the date formula.
        CRInvoicing.FFormulas(29) = "FGDateV ='" & DVDate.DateFormatString & "'"

        ' FormulaFields(30)
        GSaleGSLGlobal_definst.GSL.CalculateAmount(TransactionCode, GDataGDGlobal_definst.GD.MainCurrency, GDataGDGlobal_definst.GD.SecondCurrency, AmountTTC, AmountEUR, True, True)
        ' Total uses the same CalculateAmount call as the compact report, for the whole
        ' transaction.
        Source = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(AmountTTC, True)
        CRInvoicing.FFormulas(30) = "FGTotalV ='" & GBasicGBGlobal_definst.GB.VBtoCR(Source) & "'"

        ' FormulaFields(31)
        If Not GDataGDGlobal_definst.GD.SecondCurrency Is Nothing Then
            Source = GDataGDGlobal_definst.GD.SecondCurrency.FormatCurrency(AmountEUR, True)
            CRInvoicing.FFormulas(31) = "FGTotalVEuro ='" & GBasicGBGlobal_definst.GB.VBtoCR(Source) & "'"


            ' The exchange-rate line '1 second = rate main' is added only when FindExchangeRateIn
            ' succeeds; Retour changes here but the method still returns True.
            Retour = GDataGDGlobal_definst.GD.SecondCurrency.FindExchangeRateIn(GDataGDGlobal_definst.GD.MainCurrency, DVAmount)

            If Retour Then
                ' FormulaFields(32)
                CRInvoicing.FFormulas(32) = "FGEuro='" & "1 " & GDataGDGlobal_definst.GD.SecondCurrency.Label.VBtoCR & " = " & CStr(DVAmount.Value) & " " & GDataGDGlobal_definst.GD.MainCurrency.Label.Value & "'"
            End If
        End If

        ' The comment is wrapped in a GBString so VBtoCR can be applied to it.
        Dim RP As New GBasic.GBString
        RP.Value = SClient.Comment.Value

        ' FormulaFields(33)
        CRInvoicing.FFormulas(33) = "FGComment ='" & RP.VBtoCR & "'"

        ' FormulaFields(34)
        CRInvoicing.FFormulas(34) = "FOrder ='" & IIf(GGlobal.SMOrder.ModifyingOrder, 1, 0) & "'"

        ' FormulaFields(35)
        CRInvoicing.FFormulas(35) = "FSymbolPlace='" & IIf(GDataGDGlobal_definst.GD.MainCurrency.SymbolFirst.Value, "Before", "After") & "'"

        ' Tax and no-tax designs have separate configuration keys and default files.
        If C.UseTax.Value = True Then
            Retour = GGlobal.Config.ReadString("Invoicing", "ReportQuality", "DesignReport\SInvoicingA4.rpt", Str, False)
        Else
            Retour = GGlobal.Config.ReadString("Invoicing", "ReportQualityNoVAT", "DesignReport\SInvoicingA4NoVAT.rpt", Str, False)
        End If

        CRInvoicing.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & Str
        CRInvoicing.Destination = destination
        CRInvoicing.WindowState = System.Windows.Forms.FormWindowState.Maximized

        ' Modification to solve bug NC-3367 (The slogan report diplay causes crash)
        CRInvoicing.ParameterFields(0) = "PTransactionCode;" & CStr(TransactionCode) & ";TRUE"
        ' Parameters use the form name;value;TRUE, with booleans written as TRUE or FALSE text.
        CRInvoicing.ParameterFields(1) = "PUseControlNumber;" & IIf(GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value, "TRUE", "FALSE") & ";TRUE"
        CRInvoicing.ParameterFields(2) = "PShowKCNum;" & IIf(GGlobal.SConfig.InvoicingWithKCNum, "TRUE", "FALSE") & ";TRUE"

        CRInvoicing.Connect = "DSN=" & "GCashState" _
                         & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                         & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"

        ' The ICompany subreport is filled only when SMRental.IsRentalAllowed is false; its slots
        ' 0 to 12 are blanked first.
        If Not GGlobal.SMRental.IsRentalAllowed Then

            ' SubReports formulas
            ' SR Client 
            CRInvoicing.SubreportToChange = ICompany
            For SIndex = 0 To 12
                CRInvoicing.FFormulas(SIndex) = "''"
            Next
            CRInvoicing.FFormulas(0) = "FCName='" & C.Name.VBtoCR & "'"
            CRInvoicing.FFormulas(1) = "FCAdress1='" & C.Address1.VBtoCR & "'"
            CRInvoicing.FFormulas(2) = "FCAdress2='" & C.Address2.VBtoCR & "'"
            CRInvoicing.FFormulas(3) = "FCAdress3='" & C.Address3.VBtoCR & "'"
            CRInvoicing.FFormulas(4) = "FCPost='" & C.PostCode.VBtoCR & "'"
            CRInvoicing.FFormulas(5) = "FCTown='" & C.Town.VBtoCR & "'"
            CRInvoicing.FFormulas(6) = "FCCountry='" & C.Country.VBtoCR & "'"
            ' Phone, fax, external reference, capital and activity code each get a caption prefix
            ' only when present; empty ones are printed as empty text.
            If C.TelephonNumber.Value <> "" Then
                CRInvoicing.FFormulas(7) = "FCTel='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFCTel)) & " " & (C.TelephonNumber.VBtoCR) & "'"
            Else
                CRInvoicing.FFormulas(7) = "FCTel=''"
            End If

            If C.FaxNumber.Value <> "" Then
                CRInvoicing.FFormulas(8) = "FCFax='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFCFax)) & " " & C.FaxNumber.VBtoCR & "'"
            Else
                CRInvoicing.FFormulas(8) = "FCFax=''"
            End If

            If C.ExternRef.Value <> "" Then
                CRInvoicing.FFormulas(9) = "FCSiren='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFCSiren)) & " " & C.ExternRef.VBtoCR & "'"
            Else
                CRInvoicing.FFormulas(9) = "FCSiren=''"
            End If

            If C.Capital.Value <> "" Then
                CRInvoicing.FFormulas(10) = "FCCapital='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFCCapital)) & " " & C.Capital.VBtoCR & "'"
            Else
                CRInvoicing.FFormulas(10) = "FCCapital=''"
            End If

            If C.ActivityCode.Value <> "" Then
                CRInvoicing.FFormulas(11) = "FCActCode='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFCActCode)) & " " & C.ActivityCode.VBtoCR & "'"
            Else
                CRInvoicing.FFormulas(11) = "FCActCode=''"
            End If

            CRInvoicing.FFormulas(12) = "FCLegalStatus='" & C.LegalStatus.VBtoCR & "'"

            CRInvoicing.Connect = "DSN=" & "GCashState" _
                         & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                         & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"

        End If

        ' SR Contract Customer
        CRInvoicing.SubreportToChange = IContractCustomer
        For SIndex = 0 To 9
            CRInvoicing.FFormulas(SIndex) = "''"
        Next
        ' The contract-customer subreport takes name and address from SClient; activity, legal
        ' status, country and registration stay empty.
        CRInvoicing.FFormulas(0) = "FCCName='" & SClient.Name.VBtoCR & "'"
        CRInvoicing.FFormulas(1) = "FCCActCode=''"
        CRInvoicing.FFormulas(2) = "FCCLegalStatus=''"
        CRInvoicing.FFormulas(3) = "FCCAdress1='" & SClient.Address1.VBtoCR & "'"
        CRInvoicing.FFormulas(4) = "FCCAdress2='" & SClient.Address2.VBtoCR & "'"
        CRInvoicing.FFormulas(5) = "FCCAdress3='" & SClient.Address3.VBtoCR & "'"
        CRInvoicing.FFormulas(6) = "FCCPostal='" & SClient.PostCode.VBtoCR & "'"
        CRInvoicing.FFormulas(7) = "FCCTown='" & SClient.Town.VBtoCR & "'"
        CRInvoicing.FFormulas(8) = "FCCCountry=''"
        CRInvoicing.FFormulas(9) = "FCCSiren=''"

        CRInvoicing.Connect = "DSN=" & "GCashState" _
                         & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                         & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"

        ' The account subreport is skipped while an order is being modified.
        If Not GGlobal.SMOrder.ModifyingOrder Then

            ' SR Account
            CRInvoicing.SubreportToChange = IAccount
            For SIndex = 0 To 2
                CRInvoicing.FFormulas(SIndex) = "''"
            Next
            Str = "SELECT Account_Code FROM CashDeskModel WHERE CompanyCode" & GGlobal.UI.CompanyCode.VBtoSQLEgal
            Str = Str & " AND Account_CompanyCode" & GGlobal.UI.CompanyCode.VBtoSQLEgal
            Str = Str & " AND Code" & GGlobal.UI.CashDeskModel.Code.VBtoSQLEgal
            ' When the cash-desk model row exists, its Account_Code is looked up with FindAccount.
            ' With no row, or when the query fails, DVAccountCode is Nothing and all three account
            ' formulas are empty.
            Retour = GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Str, RS, NbrLines)

            If Retour Then
                If NbrLines <> 0 Then
                    DVAccountCode = New GBasic.GBString
                    DVAccountCode.Value = Trim(CStr(RS.rdoColumns("Account_Code").Value))
                    Retour = GDataGDGlobal_definst.GD.FindAccount(GGlobal.UI.CompanyCode, DVAccountCode, Account)
                Else
                    DVAccountCode = Nothing
                End If
                Call RS.Close()
            Else
                DVAccountCode = Nothing
            End If
            If DVAccountCode Is Nothing Then
                CRInvoicing.FFormulas(0) = "FGAccount =''"
                CRInvoicing.FFormulas(1) = "FGAccountNum =''"
                CRInvoicing.FFormulas(2) = "FGAccountLabel =''"
            Else
                CRInvoicing.FFormulas(0) = "FGAccount ='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(53, ESInvoicing.EFGAccount)) & "'"
                CRInvoicing.FFormulas(1) = "FGAccountNum ='" & Account.Num.VBtoCR & "'"
                CRInvoicing.FFormulas(2) = "FGAccountLabel ='" & Account.Label.VBtoCR & "'"
            End If

            CRInvoicing.Connect = "DSN=" & "GCashState" _
                         & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                         & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
        End If
        ' SR Tax
        If C.UseTax.Value Then

            ' The tax subreport is filled only for companies that use tax.
            CRInvoicing.SubreportToChange = ITax
            For SIndex = 0 To 2
                CRInvoicing.FFormulas(SIndex) = "''"
            Next
            CRInvoicing.FFormulas(0) = "FGTotalHT ='" & GGlobal.MMessage.FindMessage(53, ESInvoicing.EFGTotalHT) & "'"
            CRInvoicing.FFormulas(1) = "FGTotalTax ='" & GGlobal.MMessage.FindMessage(53, ESInvoicing.EFGTotalTax) & "'"
            CRInvoicing.FFormulas(2) = "FGTax ='" & GGlobal.MMessage.FindMessage(53, ESInvoicing.EFGTax) & "'"

            CRInvoicing.Connect = "DSN=" & "GCashState" _
                         & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                         & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"

        End If

        ' SR Payments (older but linked to the report, no mod)
        CRInvoicing.SubreportToChange = IPayment
        ' The payment caption is left out while an order is being modified.
        If Not GGlobal.SMOrder.ModifyingOrder Then
            CRInvoicing.FFormulas(0) = "FEPayment ='" & GGlobal.MMessage.FindMessage(53, ESInvoicing.EFEPayment) & "'"
        End If

        CRInvoicing.Connect = "DSN=" & "GCashState" _
                    & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                    & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"

        If C.UseTax.Value Then
            ' SR MoneyFormat
            CRInvoicing.SubreportToChange = IDetailBis
            For SIndex = 0 To 2
                CRInvoicing.FFormulas(SIndex) = "''"
            Next
            CRInvoicing.FFormulas(0) = "FFormat='" & GDataGDGlobal_definst.GD.MainCurrency.CFormat.Value & "'"
            ' Here a WithBlank space always goes before the code, unlike the currency label of the
            ' main report.
            CRInvoicing.FFormulas(1) = "FCodeAlpha='" & IIf(GDataGDGlobal_definst.GD.MainCurrency.WithBlank.Value, " ", "") & GDataGDGlobal_definst.GD.MainCurrency.CodeAlpha.VBtoCR & "'"

            CRInvoicing.Connect = "DSN=" & "GCashState" _
                         & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                         & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
        End If

        CRInvoicing.SubreportToChange = IMoreInf

        CRInvoicing.Connect = "DSN=" & "GCashState" _
                    & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                    & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"


        CRInvoicing.SubreportToChange = IKCNum

        CRInvoicing.Connect = "DSN=" & "GCashState" _
                    & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                    & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"

        CRInvoicing.SubreportToChange = ""
        CRInvoicing.SelectionFormula = "{SOperation.OperationType} in [0, 10, 8, 9, 11, 12, 4, 7] AND" _
                                    & "{SOperation.TransactionCode} = " & CStr(TransactionCode)
        ' On Error Resume Next keeps a failure during the run from being raised; the method
        ' returns True regardless.
        On Error Resume Next
        CRInvoicing.Action = 1
        On Error GoTo 0

        EditInvoicing = True

    End Function


#End Region

    'Description: Delete a transaction
    'Created : 3.5.4
    Public Function DeleteLastTransaction(ByRef GCommit As Boolean) As Boolean
        ' Deletes the global operation's transaction and moves the global InternalRef back by the
        ' number of operations deleted, so those refs are reused; InternalRef 20 with 3 deleted
        ' becomes 17.
        Dim DeletedOperationNb As Short
        Dim Retour As Boolean

        Retour = GSaleGSLGlobal_definst.GSL.DeleteTransaction(GGlobal.SOperation.TransactionCode, DeletedOperationNb, GCommit)
        GGlobal.SOperation.InternalRef = GGlobal.SOperation.InternalRef - DeletedOperationNb

        DeleteLastTransaction = Retour

    End Function


    'Description: Waiting until requests in process is finished or not in process
    'Created : 4.0
    Public Sub WaitUntilRequestsInProcess(Optional ByVal bWaitRequest As Boolean = False, Optional ByVal FirstInternalRef As Double = 0)
        Dim tmp As Boolean

        ' The sale timer stays off when this method returns; callers restore it with
        ' ReActivateTimer.
        frmSale.DefInstance.tmrSale.Enabled = False
        frmSale.DefInstance.Cursor = Cursors.WaitCursor

        ' Polls TestEditTicket every 250 ms. The loop ends when TestEditTicket returns False, or,
        ' unless bWaitRequest is set, as soon as it reports tmp False.
        While frmSale.DefInstance.TestEditTicket(FirstInternalRef, tmp)
            If tmp = False And bWaitRequest = False Then
                Exit While
            End If

            'Sleep 250 ms and continue the test
            Call GBasicGBGlobal_definst.GB.FSystem.Sleep(250)
        End While

    End Sub
    'Description: ReActivate the tmrSale timer
    'Created : 3.5.7
    Public Sub ReActivateTimer()
        ' Counterpart of WaitUntilRequestsInProcess: restores the default cursor and re-enables
        ' tmrSale.
        frmSale.DefInstance.Cursor = Cursors.Default
        frmSale.DefInstance.tmrSale.Enabled = True
    End Sub
    'Description: Cancel date is bad or good
    'Created : 3.5.7
    Public Function CancelDateOK(ByRef CDateTime As Date) As Boolean
        Dim Decal As Integer

        CancelDateOK = True

        ' Decal is the CancelTime configuration value as a number of seconds from midnight;
        ' '00:30:00' gives 1800.
        Decal = CInt(DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate("00:00:00"), CDate(GGlobal.SConfig.CancelTime)))

        ' A CancelTime of '00:00:00' removes the limit. Otherwise cancelling is refused once now
        ' is later than CDateTime plus Decal, so with 1800 an operation at 10:00:00 can be
        ' cancelled until 10:30:00.
        If GGlobal.SConfig.CancelTime <> "00:00:00" And Now > DateAdd(Microsoft.VisualBasic.DateInterval.Second, Decal, CDateTime) Then
            CancelDateOK = False
        Else
            CancelDateOK = True
        End If

    End Function

#Region "Cancellation"
    'Description: Cancel a transaction
    'Created : 2.5
    'Modified : 4.0.1 - Cancellation Transaction with Deposit
    Public Function CancelTransaction(ByRef TransactionCode As Integer, ByRef AllOperation As Boolean, ByRef Substract As Boolean) As Boolean
        ' Collects a transaction's operations to cancel, then cancels them inside one GSL
        ' transaction in ECancelAll mode, rolling back and returning False on the first failure.
        Dim SList As New List(Of GSale.GSOperation)
        Dim SOpe As New GSale.GSOperation
        Dim result As Boolean
        Dim cancel As Boolean

        result = GSaleGSLGlobal_definst.GSL.SCashState.FindFirstSOperationFromTransaction(TransactionCode, False, SOpe)

        While result
            ' Operations tied to a caution (nonzero CautionInternalRef) are never collected, since
            ' CancelCaution handles cautions through their source. Payments and change are
            ' collected only when AllOperation is set; sale, cancellation and automatic-return
            ' types always.
            If SOpe.CautionInternalRef = 0 Then
                Select Case SOpe.OperationType
                    Case GSale.GDeclaration.EOperation.EOPPayment, GSale.GDeclaration.EOperation.EOPChange
                        cancel = AllOperation
                    Case GSale.GDeclaration.EOperation.EOPSale, GSale.GDeclaration.EOperation.EOPCancellation, _
                         GSale.GDeclaration.EOperation.EOPAutomaticReturn, GSale.GDeclaration.EOperation.EOPAutomaticReturnCancellation
                        cancel = True
                    Case Else
                        cancel = False
                End Select
            Else
                cancel = False
            End If

            If cancel Then
                SList.Add(SOpe)
            End If

            ' A new object each round makes every list entry a distinct operation.
            SOpe = New GSale.GSOperation
            result = GSaleGSLGlobal_definst.GSL.SCashState.FindNextSOperationFromTransaction(SOpe)
        End While

        Call GSaleGSLGlobal_definst.GSL.BeginTransaction()
        For Each SOpe In SList
            If Not CancelSOperation(SOpe, ECancelSOperationMode.ECancelAll, Substract) Then
                Call GSaleGSLGlobal_definst.GSL.EndTransaction(False)
                CancelTransaction = False
                Exit Function
            End If
        Next
        CancelTransaction = GSaleGSLGlobal_definst.GSL.EndTransaction(True)
    End Function
    'Description: Cancel a SOperation
    'Created : 2.5
    Public Function CancelSOperation(ByRef MainSourceOpe As GSale.GSOperation, ByVal Mode As ECancelSOperationMode, ByVal bSubstract As Boolean) As Boolean

        ' Reads the source again by InternalRef and prepares a cancelling copy with
        ' PrepareCancelOp. Payments and change become one opposite operation with their payment
        ' more infos. Ticket operations are cancelled in slices of consecutive units sharing the
        ' same CheckNotPrintedWithArray flag, each slice with its own cautions, more infos and
        ' link tickets. Remaining link tickets go through CancelLinkTicketFinal, and the global
        ' operation is set up as a cancellation. The result stays False on any failure, including
        ' a source that is not found.
        Dim NotPrinted As Boolean
        Dim bNotPrintedWithArray As Boolean
        Dim SourceOpe As New GSale.GSOperation
        Dim PMI As New GSale.GSPaymentMoreInfo

        If GSaleGSLGlobal_definst.GSL.FindSOperation(MainSourceOpe.InternalRef, SourceOpe) Then
            ' treatment of the simple cancellation Operation
            Call PrepareCancelOp(SourceOpe, CDbl(0), bSubstract)
            ' Quantity is made positive here, even for sources stored with a negative quantity.
            Dim Quantity As Short = Math.Abs(SourceOpe.Quantity)
            If SourceOpe.OperationType = GSale.GDeclaration.EOperation.EOPPayment Or _
                        SourceOpe.OperationType = GSale.GDeclaration.EOperation.EOPChange Then

                ' The opposite payment takes the next global InternalRef before it is added.
                GGlobal.SOperation.InternalRef = GGlobal.SOperation.InternalRef + 1
                SourceOpe.InternalRef = GGlobal.SOperation.InternalRef
                If SourceOpe.AddNew(False) Then

                    ' Payment more infos are read from the caller's operation and written to the
                    ' new one; a failed write ends the search and returns False.
                    If MainSourceOpe.FindFirstSPaymentMoreInfo(PMI, Nothing) Then
                        Do
                            ' Add more infos for this payment operation
                            If Not SourceOpe.AddNewSPaymentMoreInfo(PMI, False) Then
                                GSaleGSLGlobal_definst.GSL.EndFindSPaymentMoreInfo()
                                Exit Function
                            End If
                        Loop While MainSourceOpe.FindNextSPaymentMoreInfo(PMI)
                    End If
                    CancelSOperation = True
                End If
            Else

                ' initialization of treatment of the Number Of Printed
                Dim FirstNumOrder, tFirstNumOrder As Short
                Dim bNotPrinted As Boolean
                ' NotPrinted is True when the source does not carry the -2 marker.
                NotPrinted = Not (SourceOpe.NumberOfPrinted = CInt(-2))
                ' b has Quantity+1 entries. Index 0 is unused, and indexes 1 to Quantity are unit
                ' orders.
                Dim b(Quantity) As Boolean
                ' The flags are filled only when the source lacks the -2 marker and the caller's
                ' operation has a non-negative NumberOfPrinted, or in ECancelNotPrinted mode.
                ' Otherwise every entry stays False and one slice covers all units.
                If (NotPrinted And MainSourceOpe.NumberOfPrinted >= 0) Or Mode = ECancelSOperationMode.ECancelNotPrinted Then
                    bNotPrintedWithArray = CheckNotPrintedWithArray(MainSourceOpe, b)
                End If

                Dim FirstNotPrinted As Short = 1
                ' Slice walk: from FirstNotPrinted, count the following units with the same flag,
                ' cancel that run, then jump past it. Flags F,F,T,T,F for 5 units give slices 1-2,
                ' 3-4 and 5. Without flag data the single slice is units 1 to Quantity.
                Do
                    bNotPrinted = b(FirstNotPrinted)
                    If bNotPrintedWithArray Then
                        tFirstNumOrder = 1
                        For FirstNumOrder = CShort(FirstNotPrinted + 1) To Quantity
                            If Not b(FirstNumOrder) = bNotPrinted Then
                                Exit For
                            End If
                            tFirstNumOrder = CShort(tFirstNumOrder + 1)
                        Next
                    Else
                        tFirstNumOrder = Quantity
                    End If

                    ' ECancelNotPrinted skips slices whose flag is False.
                    If Not (Mode = ECancelSOperationMode.ECancelNotPrinted And Not bNotPrinted) Then
                        ' SourceOpe is reused for every slice. Its print count is reset per slice:
                        ' -1 when the source lacks the -2 marker and the slice is unflagged,
                        ' otherwise -2.
                        SourceOpe.NumberOfPrinted = CShort(IIf((NotPrinted And Not bNotPrinted), -1, -2))
                        ' OrElse stops at the first failing step. Passing Not bNotPrintedWithArray
                        ' makes CancelCaution and CancelLinkTicket take all cautions and all link
                        ' groups when there is a single slice.
                        If Not FinishCancelOpe(MainSourceOpe, SourceOpe, FirstNotPrinted, tFirstNumOrder) _
                         OrElse Not CancelCaution(MainSourceOpe, SourceOpe, FirstNotPrinted, tFirstNumOrder, bSubstract, Not bNotPrintedWithArray) _
                                OrElse Not CancelMoreInfo(MainSourceOpe, SourceOpe, FirstNotPrinted, tFirstNumOrder) _
                                OrElse Not CancelLinkTicket(MainSourceOpe, SourceOpe, FirstNotPrinted, tFirstNumOrder, bSubstract, bNotPrinted, Not bNotPrintedWithArray, Mode) Then
                            Exit Function
                        End If
                    End If
                    ' Next slice starts right after the current run; the loop ends once past
                    ' Quantity.
                    FirstNotPrinted = CShort(FirstNotPrinted + tFirstNumOrder)
                Loop While FirstNotPrinted <= Quantity


                'treatment of the link tickets (common)
                If Mode = ECancelSOperationMode.ECancelNotPrinted OrElse _
                   CancelLinkTicketFinal(MainSourceOpe, SourceOpe, Mode, bSubstract, bNotPrintedWithArray) Then
                    ' Update global values for cancellations
                    With GGlobal.SOperation
                        ' With ECancelNotPrinted the final link pass is skipped. The global
                        ' operation then becomes a cancellation (an automatic-return cancellation
                        ' for voucher operations) and takes the source's client, order and
                        ' contract customer.
                        .OperationType = CType(IIf(GSaleGSLGlobal_definst.GSL.IsVoucherOperation(SourceOpe.OperationType), GSale.GDeclaration.EOperation.EOPAutomaticReturnCancellation, GSale.GDeclaration.EOperation.EOPCancellation), GSale.GDeclaration.EOperation)
                        .ClientCode.Value = SourceOpe.ClientCode.Value
                        .ClientCompanyCode.Value = SourceOpe.ClientCompanyCode.Value
                        .OrderCode.Value = SourceOpe.OrderCode.Value
                        .OrderCompanyCode.Value = SourceOpe.OrderCompanyCode.Value
                        .ContractCustomerCode.Value = SourceOpe.ContractCustomerCode.Value
                    End With
                    CancelSOperation = True
                End If
            End If
        End If
    End Function

    Private Function CancelLinkTicket(ByRef MainSourceOpe As GSale.GSOperation, ByRef MainCancelOpe As GSale.GSOperation, ByVal FirstNumOrder As Short, ByVal MainQty As Short, ByVal bSubstract As Boolean, ByVal bNotPrinted As Boolean, ByVal bCancelExtraLinkTickets As Boolean, ByVal Mode As ECancelSOperationMode) As Boolean
        'bCancelExtraLinkTickets = equivalent bAlreadyPrinted
        Dim LinkSourceOpe As New GSale.GSOperation
        Dim LinkCancelOpe As New GSale.GSOperation
        Dim NotPrinted As Boolean
        Dim tFirstNumOrder As Short
        Dim Q As Short
        Dim bFound As Boolean
        Dim Inter0 As Integer

        ' Only main operations have link tickets to cancel; for others the loop never runs and
        ' True is returned.
        If GSaleGSLGlobal_definst.GSL.IsMainOperation(MainSourceOpe.OperationType) Then
            bFound = MainSourceOpe.FindFirstSOperationLinkTicket(LinkSourceOpe, False)
        Else
            bFound = False
        End If

        While bFound
            If bCancelExtraLinkTickets Then
                ' Each link ticket has |Quantity| \ LinkQuantity groups, one per main unit. All
                ' are taken for a single-slice cancel; otherwise only the groups overlapping the
                ' slice.
                Q = CShort(Math.Abs(LinkSourceOpe.Quantity) \ LinkSourceOpe.LinkQuantity)
            Else
                ' Example: slice 2-3 against 4 groups gives start 2 and count 2.
                CalcIntersection(FirstNumOrder, MainQty, CShort(1), CShort(Math.Abs(LinkSourceOpe.Quantity) \ LinkSourceOpe.LinkQuantity), Inter0, Q)
            End If
            ' Print-apart link tickets are left to CancelLinkTicketFinal unless
            ' CancelLinkTicketWithMainTicket is set.
            If Q > 0 And Not (Not GGlobal.SConfig.CancelLinkTicketWithMainTicket And IsLinkTicketPrintApart(LinkSourceOpe)) Then

                ' The link ticket is read again into LinkCancelOpe, so the copy rather than
                ' LinkSourceOpe is changed; on failure the open link search is closed before
                ' returning False.
                If Not GSaleGSLGlobal_definst.GSL.FindSOperation(LinkSourceOpe.InternalRef, LinkCancelOpe) Then
                    GSaleGSLGlobal_definst.GSL.EndFindSOperationLinkTicket()
                    Exit Function
                End If
                ' Through MainInternalRef, the cancelled link ticket points to the main cancel
                ' operation.
                Call PrepareCancelOp(LinkCancelOpe, MainCancelOpe.InternalRef, bSubstract)
                NotPrinted = Not (LinkCancelOpe.NumberOfPrinted = CInt(-2))
                LinkCancelOpe.NumberOfPrinted = CShort(IIf((NotPrinted And Not bNotPrinted), -1, -2))
                ' Groups are converted to link units: the first is
                ' (FirstNumOrder-1)*LinkQuantity+1 and the count is Q*LinkQuantity. Slice 2-3 with
                ' LinkQuantity 2 gives units 3 to 6.
                tFirstNumOrder = CShort((FirstNumOrder - 1) * LinkSourceOpe.LinkQuantity + 1)
                Q = CShort(Q * LinkSourceOpe.LinkQuantity)
                If Not FinishCancelOpe(LinkSourceOpe, LinkCancelOpe, tFirstNumOrder, Q) _
                 OrElse Not CancelCaution(LinkSourceOpe, LinkCancelOpe, tFirstNumOrder, Q, bSubstract, bCancelExtraLinkTickets) _
                        OrElse Not CancelMoreInfo(LinkSourceOpe, LinkCancelOpe, tFirstNumOrder, Q) Then
                    GSaleGSLGlobal_definst.GSL.EndFindSOperationLinkTicket()
                    Exit Function
                End If

            End If
            bFound = MainSourceOpe.FindNextSOperationLinkTicket(LinkSourceOpe)
        End While
        CancelLinkTicket = True

    End Function

    ''' <summary>
    ''' Second pass over a main operation's link tickets after all slices. Print-apart link tickets
    ''' not cancelled with the main ticket are cancelled whole in ECancelAll mode and skipped
    ''' otherwise. Other link tickets are handled only when bCancelExtraLinkTickets is set, and then
    ''' only for units past |main Quantity|*LinkQuantity. The chosen range is cut into slices by the
    ''' CheckNotPrintedWithArray flags, as in CancelSOperation.
    ''' </summary>
    Private Function CancelLinkTicketFinal(ByRef MainSourceOpe As GSale.GSOperation, ByRef MainCancelOpe As GSale.GSOperation, ByVal Mode As ECancelSOperationMode, ByVal bSubstract As Boolean, ByVal bCancelExtraLinkTickets As Boolean) As Boolean
        Dim LinkSourceOpe As New GSale.GSOperation
        Dim LinkCancelOpe As New GSale.GSOperation
        Dim bNotPrinted As Boolean
        Dim NotPrinted As Boolean
        Dim tFirstNumOrder, bFirstNumOrder, FirstNumOrder, ii As Short
        Dim Inter0 As Integer
        Dim bFound As Boolean
        Dim doublag As Boolean
        Dim bCancel As Boolean
        Dim bNotPrintedWithArray As Boolean

        ' Update the link ticket cancellation
        If GSaleGSLGlobal_definst.GSL.IsMainOperation(MainSourceOpe.OperationType) Then
            bFound = MainSourceOpe.FindFirstSOperationLinkTicket(LinkSourceOpe, False)
        Else
            bFound = False
        End If
        While bFound
            If Not GSaleGSLGlobal_definst.GSL.FindSOperation(LinkSourceOpe.InternalRef, LinkCancelOpe) Then
                GSaleGSLGlobal_definst.GSL.EndFindSOperationLinkTicket()
                Exit Function
            End If
            ' A main ref of 0 is passed, so these cancel operations get no MainInternalRef.
            Call PrepareCancelOp(LinkCancelOpe, 0, bSubstract)
            NotPrinted = Not (LinkCancelOpe.NumberOfPrinted = CInt(-2))

            bCancel = True
            ' In ECancelAll mode, doublag selects the whole link ticket, units 1 to |Quantity|.
            If IsLinkTicketPrintApart(LinkSourceOpe) Then
                If Not GGlobal.SConfig.CancelLinkTicketWithMainTicket Then
                    If Mode = ECancelSOperationMode.ECancelAll Then
                        doublag = True
                        bFirstNumOrder = 1
                        FirstNumOrder = CShort(Math.Abs(LinkSourceOpe.Quantity))
                    Else
                        bCancel = False
                    End If
                Else
                    doublag = False
                End If
            End If

            If bCancel And Not doublag Then
                If bCancelExtraLinkTickets Then
                    ' Extra units start after those tied to main units: main quantity 2 with
                    ' LinkQuantity 2 starts at unit 5, and with link quantity 6 the open-ended
                    ' intersection leaves a count of 2 (units 5 and 6).
                    bFirstNumOrder = CShort(Math.Abs(MainSourceOpe.Quantity) * LinkSourceOpe.LinkQuantity + 1)
                    CalcIntersection(bFirstNumOrder, CShort(-1), CShort(1), CShort(Math.Abs(LinkSourceOpe.Quantity)), Inter0, FirstNumOrder)
                    ' No units beyond the main units means nothing is cancelled for this link
                    ' ticket.
                    bCancel = FirstNumOrder > 0
                Else
                    bCancel = False
                End If
            End If

            If bCancel Then
                bNotPrintedWithArray = False
                ' b is sized by the link ticket's own quantity and indexed by link unit order.
                Dim b(Math.Abs(LinkSourceOpe.Quantity)) As Boolean
                If NotPrinted And MainSourceOpe.NumberOfPrinted >= 0 Then
                    bNotPrintedWithArray = CheckNotPrintedWithArray(LinkSourceOpe, b)
                End If
                Do
                    bNotPrinted = b(bFirstNumOrder)
                    If bNotPrintedWithArray Then
                        tFirstNumOrder = CShort(1)
                        For ii = CShort(bFirstNumOrder + 1) To Math.Abs(LinkSourceOpe.Quantity)
                            If Not b(ii) = bNotPrinted Then
                                Exit For
                            End If
                            tFirstNumOrder = CShort(tFirstNumOrder + 1)
                        Next
                    Else
                        tFirstNumOrder = FirstNumOrder
                    End If

                    ' Same slice rule as in CancelSOperation: ECancelNotPrinted skips unflagged
                    ' runs.
                    If Not (Mode = ECancelSOperationMode.ECancelNotPrinted And Not bNotPrinted) Then
                        LinkCancelOpe.NumberOfPrinted = CShort(IIf(NotPrinted And Not bNotPrinted, -1, -2))

                        ' CancelCaution takes all cautions only for a whole print-apart link
                        ' ticket with no flag data.
                        If Not FinishCancelOpe(LinkSourceOpe, LinkCancelOpe, bFirstNumOrder, tFirstNumOrder) _
                         OrElse Not CancelCaution(LinkSourceOpe, LinkCancelOpe, bFirstNumOrder, tFirstNumOrder, bSubstract, Not bNotPrintedWithArray And doublag) _
                                OrElse Not CancelMoreInfo(LinkSourceOpe, LinkCancelOpe, bFirstNumOrder, tFirstNumOrder) Then
                            GSaleGSLGlobal_definst.GSL.EndFindSOperationLinkTicket()
                            Exit Function
                        End If
                    End If
                    bFirstNumOrder = CShort(bFirstNumOrder + tFirstNumOrder)
                Loop While bFirstNumOrder <= FirstNumOrder
            End If
            bFound = MainSourceOpe.FindNextSOperationLinkTicket(LinkSourceOpe)
        End While
        CancelLinkTicketFinal = True
    End Function

    ''' <summary>
    ''' Copies every sale more info of units FirstNumOrder to FirstNumOrder+Qty-1 onto the cancel
    ''' operation. The first unit with no more infos stops the copy for the remaining units but
    ''' still counts as success; only a failed add returns False.
    ''' </summary>
    Private Function CancelMoreInfo(ByRef SourceOpe As GSale.GSOperation, ByRef CancelOpe As GSale.GSOperation, ByVal FirstNumOrder As Short, ByVal Qty As Short) As Boolean

        Dim II As Short
        Dim SMIList As List(Of GSale.GSSaleMoreInfo)

        For II = FirstNumOrder To FirstNumOrder + Qty - 1
            SMIList = New List(Of GSale.GSSaleMoreInfo)()
            If Not SourceOpe.FindAllSSaleMoreInfos(SMIList, True, Nothing, II) OrElse SMIList Is Nothing Then
                Exit For
            End If
            For Each SMI As GSale.GSSaleMoreInfo In SMIList
                If Not CancelOpe.AddNewSSaleMoreInfo(SMI, False) Then
                    CancelMoreInfo = False
                    Exit Function
                End If
            Next
        Next II
        CancelMoreInfo = True
    End Function

    ''' <summary>
    ''' Creates a cancelling copy of each caution of the source that overlaps the slice, or of every
    ''' caution when bCancelAll. Each copy gets CautionInternalRef set to the cancel operation and a
    ''' MainInternalRef pointing to the cancel operation's main operation, or to the cancel
    ''' operation itself when it has none. Amounts are recomputed as price times quantity in the
    ''' main currency.
    ''' </summary>
    Private Function CancelCaution(ByRef SourceOpe As GSale.GSOperation, ByRef CancelOpe As GSale.GSOperation, ByVal FirstNumOrder As Integer, ByVal Qty As Short, ByVal bSubstract As Boolean, ByVal bCancelAll As Boolean) As Boolean
        Dim SourceCautionOpe As New GSale.GSOperation
        Dim Inter0 As Integer
        Dim Q As Short
        Dim CancelOperationId As Double
        Dim bExist As Boolean

        ' CancelOperationId picks the top of the chain, so cautions of a link ticket attach to the
        ' main cancel operation.
        If CancelOpe.MainInternalRef <> 0 Then
            CancelOperationId = CancelOpe.MainInternalRef
        Else
            CancelOperationId = CancelOpe.InternalRef
        End If
        bExist = SourceOpe.FindFirstSOperationLinkCaution(SourceCautionOpe)
        While bExist
            Dim tFirstNumOrder As Integer
            ' The caution's start relative to the source, from control or first ticket numbers:
            ' source control 100 and caution control 103 give position 4.
            If GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value Then
                tFirstNumOrder = SourceCautionOpe.NumControlTicket - SourceOpe.NumControlTicket + 1
            Else
                tFirstNumOrder = SourceCautionOpe.NumFirstTicket - SourceOpe.NumFirstTicket + 1
            End If
            If Not bCancelAll Then
                ' Example: slice units 3-4 and a caution at position 4 for 3 units give start 4
                ' and quantity 1.
                CalcIntersection(FirstNumOrder, Qty, tFirstNumOrder, CShort(Math.Abs(SourceCautionOpe.Quantity)), Inter0, Q)
            Else
                ' With bCancelAll, Inter0 is forced to 1 and the caution keeps its full quantity,
                ' so its numbers restart at the source's first number.
                Inter0 = 1
            End If
            If bCancelAll Or Inter0 > 0 Then

                ' Each caution copy takes the next global InternalRef right after PrepareCancelOp.
                Call PrepareCancelOp(SourceCautionOpe, CancelOperationId, bSubstract)
                With SourceCautionOpe
                    .CautionInternalRef = CancelOpe.InternalRef
                    GGlobal.SOperation.InternalRef = GGlobal.SOperation.InternalRef + 1
                    .InternalRef = GGlobal.SOperation.InternalRef
                    ' The overlap quantity takes the sign of the cancel operation's quantity.
                    If Not bCancelAll Then
                        .Quantity = CShort(Q * Math.Sign(CancelOpe.Quantity))
                    End If

                    If GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value Then
                        If CancelOpe.NumControlTicket = 0 Then
                            .NumControlTicket = 0
                        Else
                            ' Source number plus overlap start minus one: source control 100 and
                            ' start 4 give 103. A zero number on the cancel operation stays zero,
                            ' and the other numbering field is cleared.
                            .NumControlTicket = SourceOpe.NumControlTicket + Inter0 - 1
                        End If
                        .NumFirstTicket = 0
                    Else
                        If CancelOpe.NumFirstTicket = 0 Then
                            .NumFirstTicket = 0
                        Else
                            .NumFirstTicket = SourceOpe.NumFirstTicket + Inter0 - 1
                        End If
                        .NumControlTicket = 0
                    End If
                    ' Amount is recomputed from the new quantity; the label shows the sign flipped
                    ' for cancellation types.
                    .Amount.Value = .TicketPrice.Value * .Quantity
                    .CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
                    .CurrencyAmount.Value = .Amount.Value
                    .Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(IIf(GSaleGSLGlobal_definst.GSL.IsCancelOperation(.OperationType), -.Amount.Value, .Amount.Value))
                    If Not .AddNew(False) Then
                        GSaleGSLGlobal_definst.GSL.EndFindSOperationLinkCaution()
                        Exit Function
                    End If
                End With
            End If
            bExist = SourceOpe.FindNextSOperationLinkCaution(SourceCautionOpe)
        End While

        CancelCaution = True
    End Function
    'Description: Calculate the intersection of points
    'Created : 4.3.1 - Add ControlNumber - FF
    Public Sub CalcIntersection(ByVal pa As Integer, ByVal na As Short, ByVal pb As Integer, ByVal nb As Short, ByRef pi As Integer, ByRef ni As Short)

        ' Intersects the run starting at pa of length na with the run starting at pb of length nb.
        ' pi returns the later start and ni the overlap length, never below 0; a negative na means
        ' the first run has no end. Examples: (1,3) and (2,5) give 2,2; (5,-1) and (1,6) give 5,2;
        ' (1,2) and (4,3) give 4,0.
        If pa < pb Then
            pi = pb
            If na >= 0 Then
                ni = CShort(GetMin(nb, na - (pb - pa)))
            Else
                ni = nb
            End If
        Else
            pi = pa
            If na >= 0 Then
                ni = CShort(GetMin(na, nb - (pa - pb)))
            Else
                ni = CShort(nb - (pa - pb))
            End If
        End If

        If ni < 0 Then
            ni = 0
        End If

    End Sub

    ''' <summary>
    ''' IIf evaluates both arguments; ties return a.
    ''' </summary>
    Private Function GetMin(ByVal a As Integer, ByVal b As Integer) As Integer
        GetMin = CInt(IIf((a > b), b, a))
    End Function
    'Description: Return true if link tickets are print apart
    'Created : 3.5.1
    Private Function IsLinkTicketPrintApart(ByVal SOpe As GSale.GSOperation) As Boolean
        ' A link ticket counts as printed apart only for not-counted sale or automatic-return
        ' types with positive quantity and without the -2 marker; every other case gives False.
        Dim T As Boolean

        T = False

        Select Case SOpe.OperationType
            Case GSale.GDeclaration.EOperation.EOPSaleNotCounted, _
                 GSale.GDeclaration.EOperation.EOPAutomaticReturnNotCounted

                If SOpe.Quantity > 0 Then
                    T = SOpe.NumberOfPrinted <> CInt(-2)
                End If
        End Select
        IsLinkTicketPrintApart = T

    End Function

    'Description: Prepare a SOperation to the cancellation
    'Create : 2.5
    Private Sub PrepareCancelOp(ByVal Ope As GSale.GSOperation, ByVal MainSaleRef As Double, ByVal bSubstract As Boolean)
        ' Turns an operation copy into its cancelling counterpart in place. It joins the current
        ' transaction and is marked not yet stored, and sale types take the current cash desk (and
        ' model and cashier unless control ticket numbers are used). Payment and change swap with
        ' negated amounts; cancellation-like types and cash pick-ups are negated; sales and
        ' automatic returns are negated with bSubstract, otherwise renamed to their cancellation
        ' type. Print counters are reset to the -2 marker.
        Dim PT As New GData.GPaymentType
        Dim Cur As New GData.GCurrency
        Dim Ticket As New GData.GTicket
        Dim IsSale As Boolean

        With Ope

            IsSale = True
            ' IsSale is False only for not-counted sale or return types carrying the -2 marker; it
            ' gates the CRetraining check at the end.
            If .OperationType = GSale.GDeclaration.EOperation.EOPSaleNotCounted Or .OperationType = GSale.GDeclaration.EOperation.EOPAutomaticReturnNotCounted Then
                IsSale = .NumberOfPrinted <> -2
            End If

            .TransactionCode = GGlobal.SOperation.TransactionCode
            .IsAlreadyStored.Value = False

            Select Case .OperationType
                Case GSale.GDeclaration.EOperation.EOPSale, GSale.GDeclaration.EOperation.EOPSaleNotCounted, _
                     GSale.GDeclaration.EOperation.EOPAutomaticReturn, GSale.GDeclaration.EOperation.EOPAutomaticReturnNotCounted
                    .CashDeskCode.Value = GGlobal.UI.CashDesk.Code.Value
                    If Not GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value Then
                        .CashDeskModelCode.Value = GGlobal.UI.CashDeskModel.Code.Value
                        .UserCode.Value = GGlobal.UI.Cashier.Code.Value
                    End If
            End Select

            ' A change of 50 becomes a payment of -50 labelled through MakeLabelPayment(False,
            ' ...). The amount label uses the main currency format when the currency is the main
            ' one, otherwise that currency's own format, if found.
            Select Case .OperationType
                Case GSale.GDeclaration.EOperation.EOPChange
                    .OperationType = GSale.GDeclaration.EOperation.EOPPayment
                    'Prepare the label
                    If GDataGDGlobal_definst.GD.FindPaymentType(.PaymentTypeCode, PT) Then
                        .Label.Value = frmSale.DefInstance.MakeLabelPayment(False, PT)
                    End If
                    .Amount.Value = -.Amount.Value
                    .CurrencyAmount.Value = -.CurrencyAmount.Value
                    .Difference.Value = -.Difference.Value
                    If .CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value Then
                        .Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(.Amount.Value)
                    Else
                        If GDataGDGlobal_definst.GD.FindCurrency(.CurrencyCode, Cur) Then
                            .Amountlabel.Value = Cur.FormatCurr(.CurrencyAmount.Value)
                        End If
                    End If

                Case GSale.GDeclaration.EOperation.EOPPayment
                    .OperationType = GSale.GDeclaration.EOperation.EOPChange
                    'Prepare the label
                    If GDataGDGlobal_definst.GD.FindPaymentType(.PaymentTypeCode, PT) Then
                        .Label.Value = frmSale.DefInstance.MakeLabelPayment(True, PT)
                    End If
                    .Amount.Value = -.Amount.Value
                    .CurrencyAmount.Value = -.CurrencyAmount.Value
                    .Difference.Value = -.Difference.Value
                    If .CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value Then
                        .Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(.Amount.Value)
                    Else
                        If GDataGDGlobal_definst.GD.FindCurrency(.CurrencyCode, Cur) Then
                            .Amountlabel.Value = Cur.FormatCurr(.CurrencyAmount.Value)
                        End If
                    End If

                Case GSale.GDeclaration.EOperation.EOPCancellation, _
                     GSale.GDeclaration.EOperation.EOPCancellationNotCounted, _
                     GSale.GDeclaration.EOperation.EOPAutomaticReturnCancellation, _
                     GSale.GDeclaration.EOperation.EOPAutomaticReturnCancellationNotCounted, _
                     GSale.GDeclaration.EOperation.EOPCashPu

                    .Quantity = CShort(-.Quantity)
                    .Amount.Value = -.Amount.Value

                Case GSale.GDeclaration.EOperation.EOPSale
                    If bSubstract Then
                        .Quantity = CShort(-.Quantity)
                        .Amount.Value = -.Amount.Value
                    Else
                        .OperationType = GSale.GDeclaration.EOperation.EOPCancellation
                    End If

                Case GSale.GDeclaration.EOperation.EOPAutomaticReturn
                    If bSubstract Then
                        .Quantity = CShort(-.Quantity)
                        .Amount.Value = -.Amount.Value
                    Else
                        .OperationType = GSale.GDeclaration.EOperation.EOPAutomaticReturnCancellation
                    End If

                Case GSale.GDeclaration.EOperation.EOPSaleNotCounted
                    If bSubstract Then
                        ' A not-counted sale without a main ref is treated as standalone: with
                        ' bSubstract it becomes a negated sale, otherwise a cancellation with
                        ' LinkQuantity 0. With a main ref it becomes a negated not-counted sale or
                        ' a not-counted cancellation.
                        If MainSaleRef = CDbl(0) Then
                            .OperationType = GSale.GDeclaration.EOperation.EOPSale
                        End If
                        .Quantity = CShort(-.Quantity)
                        .Amount.Value = -.Amount.Value
                    Else
                        If MainSaleRef = CDbl(0) Then
                            .OperationType = GSale.GDeclaration.EOperation.EOPCancellation
                            .LinkQuantity = CShort(0) 'Pour eviter que ce soit un sale link
                        Else
                            .OperationType = GSale.GDeclaration.EOperation.EOPCancellationNotCounted
                        End If
                    End If

                ' Same rules as the not-counted sale, using the automatic-return types.
                Case GSale.GDeclaration.EOperation.EOPAutomaticReturnNotCounted
                    If bSubstract Then
                        If MainSaleRef = CDbl(0) Then
                            .OperationType = GSale.GDeclaration.EOperation.EOPAutomaticReturn
                        End If
                        .Quantity = CShort(-.Quantity)
                        .Amount.Value = -.Amount.Value
                    Else
                        If MainSaleRef = CDbl(0) Then
                            .OperationType = GSale.GDeclaration.EOperation.EOPAutomaticReturnCancellation
                            .LinkQuantity = CShort(0) 'Pour eviter que ce soit un sale link
                        Else
                            .OperationType = GSale.GDeclaration.EOperation.EOPAutomaticReturnCancellationNotCounted
                        End If
                    End If

            End Select

            ' Payments and change already got their label above. All other types get a
            ' main-currency amount label, with the sign flipped for cancellation types.
            If Not (.OperationType = GSale.GDeclaration.EOperation.EOPPayment) And Not (.OperationType = GSale.GDeclaration.EOperation.EOPChange) Then
                .Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(IIf(GSaleGSLGlobal_definst.GSL.IsCancelOperation(.OperationType), -.Amount.Value, .Amount.Value))
            End If

            ' The trailing parenthesised part of the label is removed.
            .Label.Value = CancelCleanLabel(.Label.Value)

            ' Main operations lose any main ref; others point to MainSaleRef, which is 0 for
            ' top-level cancellations.
            If GSaleGSLGlobal_definst.GSL.IsMainOperation(.OperationType) Then
                .MainInternalRef = CDbl(0)
            Else
                .MainInternalRef = MainSaleRef
            End If
            .NumberOfPrinted = CShort(-2)
            .NumberOfDuplicate = CShort(-2)
            .RealNumberOfPrinted = CShort(0)
            .RealNumberOfDuplicate = CShort(0)

            ' In sale mode, a cancellation with positive quantity whose ticket has CRetraining is
            ' set to -1 instead of -2, unless IsSale is False.
            If ((GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale) And GSaleGSLGlobal_definst.GSL.IsCancelOperation(.OperationType) And (.Quantity > 0) And IsSale) Then

                If GDataGDGlobal_definst.GD.FindTicketInPG(.PriceGroupCode, .TicketCompanyCode, .TicketCode, .TicketMinUnit, Ticket) Then
                    If Ticket.CRetraining.Value Then
                        .NumberOfPrinted = CShort(-1)
                    End If
                End If
            End If

        End With

    End Sub
    'Description: Clean the label from all the information not necessary
    'Created : 3.5.7
    'Modified : 3.6.2
    Private Function CancelCleanLabel(ByVal lbl As String) As String
        ' Finds the last '(' in the label and keeps the text before it minus one more character,
        ' the preceding space. 'Day pass (2)' becomes 'Day pass'; a label without '(' is returned
        ' unchanged.
        Dim I, LastPos As Short

        ' I want the lower position of the "(" in the label
        LastPos = 0
        I = 0
        Do
            I = CShort(InStr(I + 1, lbl, "(", CompareMethod.Binary))
            If I <> 0 Then
                LastPos = I
            End If
        Loop While I <> 0

        If LastPos <> 0 Then
            lbl = Left(lbl, LastPos - 2)
        End If

        CancelCleanLabel = lbl

    End Function
    'Description : Finish the cancel operation
    'Created : 4.0.7
    'Modified : 4.0.1
    Private Function FinishCancelOpe(ByRef SourceOpe As GSale.GSOperation, ByRef CancelOpe As GSale.GSOperation, ByVal FirstNumOrder As Integer, ByVal Qty As Short) As Boolean
        ' Sets up the cancel operation and stores it. It takes the next global InternalRef and the
        ' slice quantity, and its first ticket or control number becomes the source's number plus
        ' FirstNumOrder-1, with the other cleared. Amounts are recomputed in the main currency. A
        ' source without the -2 marker that has a number gets a relabel with its ticket number.
        ' After AddNew, frmSale.ChooseSupport picks the print support, and its result is returned;
        ' a failed AddNew returns False.
        Dim bUseControlNumber As Boolean

        With CancelOpe
            GGlobal.SOperation.InternalRef = GGlobal.SOperation.InternalRef + 1
            .InternalRef = GGlobal.SOperation.InternalRef
            ' Sign keeps the direction PrepareCancelOp set; a slice of 2 on a negated operation
            ' gives -2.
            .Quantity = CShort(Qty * System.Math.Sign(CancelOpe.Quantity))

            If GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value Then
                If SourceOpe.NumControlTicket = 0 Then
                    .NumControlTicket = 0
                Else
                    bUseControlNumber = True
                    ' Source control 200 and FirstNumOrder 3 give 202.
                    .NumControlTicket = SourceOpe.NumControlTicket + FirstNumOrder - 1
                End If
                .NumFirstTicket = CInt(0)
            Else
                If SourceOpe.NumFirstTicket = 0 Then
                    .NumFirstTicket = CInt(0)
                Else
                    bUseControlNumber = True
                    .NumFirstTicket = SourceOpe.NumFirstTicket + FirstNumOrder - 1
                End If
                .NumControlTicket = CShort(0)
            End If
            .Amount.Value = .TicketPrice.Value * .Quantity
            .CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
            .CurrencyAmount.Value = .Amount.Value
            .Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(IIf(GSaleGSLGlobal_definst.GSL.IsCancelOperation(.OperationType), -.Amount.Value, .Amount.Value))
            If Not (SourceOpe.NumberOfPrinted = CInt(-2)) And bUseControlNumber Then
                .Label.Value = CancelCleanLabel(.Label.Value)
                Call .SetLabelNumTicket()
            End If
        End With

        If CancelOpe.AddNew(False) Then
            FinishCancelOpe = frmSale.DefInstance.ChooseSupport(CancelOpe, "", True, False, False, SourceOpe, Nothing, False)
        End If
    End Function

    ''' <summary>
    ''' Public wrapper with a scratch array of |Quantity|+1 entries; only whether any error landed
    ''' on a unit is returned.
    ''' </summary>
    Public Function CheckNotPrinted(ByRef SOpe As GSale.GSOperation) As Boolean
        Dim bNotPrinted(Math.Abs(SOpe.Quantity)) As Boolean
        Return CheckNotPrintedWithArray(SOpe, bNotPrinted)
    End Function

    ''' <summary>
    ''' Flags unit orders from the operation's stored errors, ignoring ESESOFF. Each error's ticket
    ''' number becomes a unit order relative to the control or first ticket number. ESESError flags
    ''' that unit only, and any other source flags it and every later unit. Indexes past the array
    ''' are skipped, and entries are never cleared. Returns True only when some error lands on unit
    ''' 1 or later.
    ''' </summary>
    Private Function CheckNotPrintedWithArray(ByRef SOpe As GSale.GSOperation, ByRef tNotPrinted() As Boolean) As Boolean
        Dim SError As New GSale.GSError
        Dim bFound As Boolean
        Dim tFirstNumOrder, Number As Integer


        If GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value Then
            Number = SOpe.NumControlTicket
        Else
            Number = SOpe.NumFirstTicket
        End If
        bFound = SOpe.FindFirstSError(SError)
        While bFound
            If Not SError.Source = GSale.GSError.SErrorSource.ESESOFF Then
                tFirstNumOrder = SError.TicketNumber - Number + 1
                If tFirstNumOrder > 0 Then
                    CheckNotPrintedWithArray = True
                    Dim quantity As Short
                    If SError.Source = GSale.GSError.SErrorSource.ESESError Then
                        quantity = 1
                    Else
                        ' First ticket 100, quantity 5 and an error on ticket 102 give unit 3 and
                        ' a run of 5-(102-100)=3 units, so units 3 to 5 are flagged.
                        quantity = CShort(SOpe.Quantity - (SError.TicketNumber - Number))
                    End If
                    For II As Short = CShort(tFirstNumOrder) To CShort(tFirstNumOrder + quantity - 1)
                        If II <= UBound(tNotPrinted, 1) Then
                            tNotPrinted(II) = True
                        End If
                    Next
                End If
            End If
            bFound = SOpe.FindNextSError(SError)
        End While
    End Function
#End Region

    'Description: Is the customer selected exist
    'Created : 3.5.1
    'Modified: 4.0
    Public Function IsContextCustomerOK(ByVal Customer As GData.GContractCustomer) As Boolean

        ' Outside the start of a transaction, the chosen contract customer must equal the one on
        ' the global operation, or both must be empty when no customer is given. At the start any
        ' customer is accepted. A mismatch sets a warning from message group 30 and returns False.
        IsContextCustomerOK = True

        If Not IsStartOfTransaction() Then
            If Not Customer Is Nothing Then
                IsContextCustomerOK = (GGlobal.SOperation.ContractCustomerCode.Value = Customer.Code.Value)
            Else
                IsContextCustomerOK = (GGlobal.SOperation.ContractCustomerCode.Value = "")
            End If
        End If

        If Not IsContextCustomerOK Then
            Call GBasicGBGlobal_definst.GB.Error.Init(GGlobal.MMessage, 30, ELabel.EInvalidContextCustomer, GBasic.GDeclaration.EErrorLevel.ERLWarning, "GMGUISale", "IsContextCustomerOK", "", "", 0, "")
        End If

    End Function

    'Description: Return true if is the beginning of a transaction
    'Created : 3.5.1
    Public Function IsStartOfTransaction() As Boolean
        Dim SOpe As New GSale.GSOperation

        ' True when there is no last operation, or when the last one is the EOPStar marker.
        If Not GSaleGSLGlobal_definst.GSL.FindLastOperation(SOpe) Then
            IsStartOfTransaction = True
        Else
            IsStartOfTransaction = (SOpe.OperationType = GSale.GDeclaration.EOperation.EOPStar)
        End If

    End Function
    'Description: Return true if is in the cancel list
    'Created : 3.5.1
    Public Function IsLinkTicketInControl(ByVal TicketCompanyCode As String, ByVal TicketCode As String, ByVal Usage As Short) As Boolean
        ' Wraps company, code and usage into a GTicketCodeUsage for the access-control check.
        IsLinkTicketInControl = GSDControl.GAccessControl.IsTicketControlled(New GBasic.GTicketCodeUsage(TicketCompanyCode, TicketCode, Usage))
    End Function
    'Description: Set the menu shared sales
    'Created : 4.0
    Public Sub SetMenuSharedSalesVisible()
        ' Shows the cash-desk control menu item and leaves it unchecked.
        frmSale.DefInstance.mnuCashDeskControl.Visible = True
        frmSale.DefInstance.mnuCashDeskControl.Checked = False
    End Sub

    ''' <summary>
    ''' Returns the first print support whose printer type can code keycards and whose source is the
    ''' front keycard slot, or Nothing. And is used, so both conditions are evaluated for each
    ''' support.
    ''' </summary>
    Public Function GetFrontKeycardSupport() As GData.GPrintSupport
        Dim FrontKeycardSupport As GData.GPrintSupport

        Dim FrontKeyCardSupports() As GData.GPrintSupport = GData.GPrintSupport.GetSupports(GDevice.GDeclaration.SupportTypeEnum.EPrintSupport)

        For Each FrontKeycardSupport In FrontKeyCardSupports
            If FrontKeycardSupport.Printer.PrinterType.CanCodeKeycard And FrontKeycardSupport.PrinterSource.Value = EPaperSource.EPSFrontKeyCard Then
                Return FrontKeycardSupport
            End If
        Next

        Return Nothing

    End Function
End Class
