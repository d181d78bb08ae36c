' Builds a read-only, printable text report about one sale, payment or reservation operation and
' shows it in txtDetail. The caller sets InternalRef before the form loads. frmDetail_Load fetches
' the operation into SOperation and writes a common header. It then picks one builder by operation
' type, and each builder appends label/value lines to the same ByRef string. Every label comes
' from MMessage.FindMessage keyed by an ELabel value, and TabulEgal pads each label to NBRSPACE
' columns so the "= " signs line up. Typed characters are swallowed, and the print button sends
' the finished text to a printer.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmDetail
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Each member's numeric value is the key passed to MMessage.FindMessage, counting up from
	''' ETransaction = 0, so ETitle is 26 and ECancelUserCode is 43. Inserting or reordering a
	''' member shifts every later key and shows the wrong labels, so new labels must be added at the
	''' end.
	''' </summary>
	Private Enum ELabel
		ETransaction = 0
		EOperation
		ECompany
		EPriceGroup
		EQuantity
		ENbPrintTicket
		ETicket
		EStartValidity
		EStopValidity
		EFirstTicket
		ELastTicket
		EDiscount
		ETicketPrice
		EAmount
		ELinkTicket
		EMoreInfo
		ETicketCompany
		ECashDeskModelCode
		EUserCode
		ECashDeskCode
		EOperationDate
		EAmountWithLinkTicket
		EClient
		EControlTicket
		EContractCustomer
		EVoucher
		ETitle
		EPaymentType
		EDeposit
		EcmdPrint
		EcmdOK
		EErrors
		ERef1Client
		ERef2Client
		EOrderCode
		EFamily
		ESupport
		ESupportMultiple
		ECardClient
		EzoomTitle
        ETaxRate
        ECancelCashDeskCode
        ECancelCashDeskModelCode
        ECancelUserCode
    End Enum

    ''' <summary>
    ''' Width in characters that TabulEgal pads every label to before the "= " separator, so all
    ''' values start in the same column.
    ''' </summary>
    Const NBRSPACE As Short = 37
    ''' <summary>
    ''' Column width for quantities in the linked-ticket list and for codes in the payment more-info
    ''' list.
    ''' </summary>
    Const NBCODE As Short = 6

    ''' <summary>
    ''' Column width for more-info labels, narrower than NBRSPACE because those lines are indented
    ''' by five spaces.
    ''' </summary>
    Const NBLABEL As Short = 32

    Const MyDomain As GDeclaration.EUISaleDomain = GDeclaration.EUISaleDomain.EUISDDetailWindow
    ''' <summary>
    ''' Key of the operation to show; it must be assigned before the form loads, because
    ''' frmDetail_Load uses it to fetch the operation.
    ''' </summary>
    Public InternalRef As Double
    ''' <summary>
    ''' Operation filled by frmDetail_Load and then read by LoadMessage and every build routine; if
    ''' the lookup fails it stays a freshly constructed object.
    ''' </summary>
    Dim SOperation As New GSale.GSOperation


    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

		Me.Close()

    End Sub


    ''' <summary>
    ''' Prints the report in a 10-point font of the text box's own family; the Using block disposes
    ''' the font once PrintText returns.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
        Using printFont As New Font(txtDetail.Font.Name, 10)
            GUI.GGUI.PrintText(txtDetail.Text, printFont, Nothing, False)
        End Using

    End Sub


    ''' <summary>
    ''' Gives the text box focus and clears any selection so the report is not shown highlighted
    ''' each time the window is activated.
    ''' </summary>
    Private Sub frmDetail_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

		txtDetail.Focus()
		txtDetail.SelectionLength = 0

    End Sub

    ''' <summary>
    ''' Sets the window title and button captions; reservations get the EzoomTitle caption and every
    ''' other type gets ETitle, so this must run after SOperation has been fetched.
    ''' </summary>
    Private Sub LoadMessage()
        If (SOperation.OperationType = GSale.GDeclaration.EOperation.Reservation) Then
            Me.Text = MMessage.FindMessage(17, ELabel.EzoomTitle)
        Else
            Me.Text = MMessage.FindMessage(17, ELabel.ETitle)
        End If
        Me.cmdOK.Text = MMessage.FindMessage(17, ELabel.EcmdOK)
        Me.cmdPrint.Text = MMessage.FindMessage(17, ELabel.EcmdPrint)
    End Sub


    ''' <summary>
    ''' Assembles the whole report in one local string and assigns it to txtDetail once, at the end;
    ''' if the operation is not found the text box stays empty but the captions are still set.
    ''' </summary>
    Private Sub frmDetail_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim sDetail As String = ""


        ' Printing is offered only when at least one printer is installed on the machine.
        cmdPrint.Enabled = (System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0)
        ' buildHeader must run first because it assigns the string rather than appending, which
        ' drops anything written earlier.
        If GSL.FindSOperation(InternalRef, SOperation) Then
            Call buildHeader(sDetail)

            ' A line of 85 dashes separates the common header from the type-specific section.
            sDetail &= New String("—", 85) & vbCrLf
            ' Payment and deposit-payment operations get the payment layout, reservations get the
            ' parsed reservation layout, and every other type falls through to the sale layout.
            If (SOperation.OperationType = GSale.GDeclaration.EOperation.Payment Or SOperation.OperationType = GSale.GDeclaration.EOperation.DepositPayment) Then
                Call buildPaymentOperation(sDetail)
            ElseIf (SOperation.OperationType = GSale.GDeclaration.EOperation.Reservation) Then
                Call zoomTransaction(sDetail)
            Else
                Call buildSaleOperation(sDetail)
            End If
            txtDetail.Text = sDetail
        End If
        ' Runs even when the lookup fails, so the buttons always get their captions.
        LoadMessage()

    End Sub

    ''' <summary>
    ''' Starts the report: the first line is the upper-cased message found for the operation type,
    ''' followed by company, cash desk model and cashier lines and then the operation's own
    ''' transaction, reference and date.
    ''' </summary>
    Private Sub buildHeader(ByRef s As String)
        Dim GDCompany As New GData.GCompany
        Dim GDCashDeskModel As New GData.GCashDeskModel
        Dim GDCashier As New GData.GCashier
        Dim ok As Boolean

        ' Company, cash desk model and cashier come from GSL.SCashState, the current cash state,
        ' not from the operation itself. The lookup results in ok are never checked, so each line
        ' is written with whatever the lookup left in the objects.
        ok = GD.FindCompany(GSL.SCashState.CompanyCode, GDCompany)

        ' Assignment, not append, so this resets s.
        s = UCase(MMessage.FindMessage(47, SOperation.OperationType)) & vbCrLf

        s &= New String("—", 85) & vbCrLf
        s &= TabulEgal(MMessage.FindMessage(17, ELabel.ECompany), NBRSPACE) & GDCompany.Name.Value & " (" & GDCompany.Code.Value & ")" & vbCrLf

        ' The model and cashier lookups are keyed by the company code just found, so the company
        ' lookup has to come first.
        ok = GD.FindCashDeskModel(GDCompany.Code, GSL.SCashState.CashDeskModelCode, GDCashDeskModel)
        s &= TabulEgal(MMessage.FindMessage(17, ELabel.ECashDeskModelCode), NBRSPACE) & GDCashDeskModel.Label.Value & " (" & GSL.SCashState.CashDeskModelCode.Value & ")" & vbCrLf


        ok = GD.FindCashier(GDCompany.Code, GSL.SCashState.UserCode, GDCashier)
        s &= TabulEgal(MMessage.FindMessage(17, ELabel.EUserCode), NBRSPACE) & GDCashier.Name.Value & " " & GDCashier.Surname.Value & " (" & GSL.SCashState.UserCode.Value & ")" & vbCrLf

        s &= TabulEgal(MMessage.FindMessage(17, ELabel.ETransaction), NBRSPACE) & SOperation.TransactionCode & vbCrLf
        s &= TabulEgal(MMessage.FindMessage(17, ELabel.EOperation), NBRSPACE) & SOperation.InternalRef & vbCrLf
        s &= TabulEgal(MMessage.FindMessage(17, ELabel.EOperationDate), NBRSPACE) & SOperation.OperationDate.Value & vbCrLf

    End Sub


    ''' <summary>
    ''' Appends the sale section. It covers the ticket company, optional contract customer, client,
    ''' family and order, the ticket, price group and support, then counts, prices and validity.
    ''' Cancellation details, ticket numbers, linked tickets, more-info records and print errors
    ''' follow. Optional parts are written only when their code or record exists.
    ''' </summary>
    Private Sub buildSaleOperation(ByRef s As String)
        Dim ok As Boolean
        Dim GDCompany As New GData.GCompany
        Dim totalAmount As Double
        Dim GDContractCustomer As New GData.GContractCustomer
        Dim GGCLient As New GGCLient.GClient
        Dim GGCFamily As New GGCLient.GFamily
        Dim sClientName, sFamilyName As GBasic.GBString
        Dim SOperationLinkTicket As New GSale.GSOperation
        Dim SSaleMoreInfo As New GSale.GSSaleMoreInfo
        Dim NumOrder As Short
        Dim SError As New GSale.GSError
        Dim GDPriceGroup As New GData.GPriceGroup
        Dim GDMoreInfo As New GData.GMoreInfo
        Dim SSaleSupport As New GSale.GSSaleSupport
        Dim GDSupport As New GData.GSupport
        Dim GDCashDesk As New GData.GCashDesk
        Dim GDCashDeskModelCancel As New GData.GCashDeskModel
        Dim GDCashierCancel As New GData.GCashier
        Dim moreThanOnceSupport As Boolean

        ' GDCompany holds the ticket company, and its code keys the later price group, cash desk,
        ' cash desk model, cashier and more-info lookups.
        ok = GD.FindCompany(SOperation.TicketCompanyCode, GDCompany)

        s &= TabulEgal(MMessage.FindMessage(17, ELabel.ETicketCompany), NBRSPACE) & GDCompany.Name.Value & " (" & GDCompany.Code.Value & ")" & vbCrLf
        ' The contract customer line and its voucher are written only when the operation has a
        ' contract customer code.
        If SOperation.ContractCustomerCode.Value <> "" Then

            ok = GD.FindContractCustomer(SOperation.TicketCompanyCode, SOperation.ContractCustomerCode, GDContractCustomer)

            s &= TabulEgal(MMessage.FindMessage(17, ELabel.EContractCustomer), NBRSPACE) & GDContractCustomer.Name.Value & " (" & SOperation.ContractCustomerCode.Value & ")" & vbCrLf

            If SOperation.Voucher.Value <> "" Then
                s &= TabulEgal(MMessage.FindMessage(17, ELabel.EVoucher), NBRSPACE) & SOperation.Voucher.Value & vbCrLf
            End If
        End If

        If SOperation.ClientCode.Value <> "" Then
            ok = GGC.FindClient(SOperation.TicketCompanyCode, SOperation.ClientCode, GGCLient)

            s &= TabulEgal(MMessage.FindMessage(17, ELabel.EClient), NBRSPACE) & GGCLient.Name.Value & " " & GGCLient.SurName.Value & " (" & GGCLient.Code.Value & ")" & vbCrLf

            If GGCLient.CExternalRef.Value <> "" Then
                s &= TabulEgal(MMessage.FindMessage(17, ELabel.ERef1Client), NBRSPACE) & GGCLient.CExternalRef.Value & vbCrLf
            End If


            ' The family line needs a successful lookup, but the family external reference is
            ' checked even when FindFamily returned False, so it then shows whatever the GGCFamily
            ' object already holds.
            sFamilyName = GGCLient.WhatIsFamily(GGCLient.CompanyCode, GGCLient.Code)
            If sFamilyName IsNot Nothing Then
                ok = GGC.FindFamily(SOperation.TicketCompanyCode, sFamilyName, GGCFamily)
                If ok Then
                    s &= TabulEgal(MMessage.FindMessage(17, ELabel.EFamily), NBRSPACE) & GGCFamily.Label.Value & " (" & GGCFamily.Code.Value & ")" & vbCrLf
                End If
                If GGCFamily.FExternalRef.Value <> "" Then
                    s &= TabulEgal(MMessage.FindMessage(17, ELabel.ERef2Client), NBRSPACE) & GGCFamily.FExternalRef.Value & vbCrLf
                End If

            End If

        End If

        If SOperation.OrderCode.Value <> "" Then

            s &= TabulEgal(MMessage.FindMessage(17, ELabel.EOrderCode), NBRSPACE) & SOperation.OrderCode.Value & vbCrLf

        End If


        ' The ticket code and usage number are joined with no separator; Trim removes the leading
        ' space Str adds to positive numbers. For example, code "AB" with usage 3 shows "(AB3)".
        s &= TabulEgal(MMessage.FindMessage(17, ELabel.ETicket), NBRSPACE) & SOperation.TicketLabel.Value & " (" & SOperation.TicketCode.Value & Trim(Str(SOperation.Usage)) & ")" & vbCrLf

        ok = GD.FindPriceGroup(GDCompany.Code, SOperation.PriceGroupCode, GDPriceGroup)
        s &= TabulEgal(MMessage.FindMessage(17, ELabel.EPriceGroup), NBRSPACE) & GDPriceGroup.Label.Value & " (" & SOperation.PriceGroupCode.Value & ")" & vbCrLf


        ' Reads the first support, then walks the remaining ones. Any support whose code differs
        ' from the first sets the multiple flag. For example, codes A, A print the label of A,
        ' while A, B print the ESupportMultiple message. No support records means no support line
        ' at all.
        ok = SOperation.FindFirstSSaleSupport(SSaleSupport)
        If ok = True Then
            Dim SSaleSupport2 As GSale.GSSaleSupport
            SSaleSupport2 = New GSale.GSSaleSupport()
            Do While SOperation.FindNextSSaleSupport(SSaleSupport2)
                If (SSaleSupport2.SupportCode.Value <> SSaleSupport.SupportCode.Value) Then
                    moreThanOnceSupport = True
                End If
            Loop
            s &= TabulEgal(MMessage.FindMessage(17, ELabel.ESupport), NBRSPACE)
            If moreThanOnceSupport = False Then
                ' This lookup uses SOperation.CompanyCode, whereas the other lookups here use the
                ' ticket company.
                ok = GD.FindSupport(SOperation.CompanyCode, SSaleSupport.SupportCode, GDSupport)
                If ok = True Then s &= GDSupport.Label.Value & " (" & GDSupport.Code.Value & ")"
            Else
                s &= MMessage.FindMessage(17, ELabel.ESupportMultiple)

            End If
            s &= vbCrLf
        End If

        ' The print count is left out for sales without reservation, their cancellation,
        ' reservation cancellation and sale reactivation.
        If (SOperation.OperationType <> GSale.GDeclaration.EOperation.SaleNoReservation) _
            And (SOperation.OperationType <> GSale.GDeclaration.EOperation.CancelSaleNoReservation) _
            And (SOperation.OperationType <> GSale.GDeclaration.EOperation.CancelReservation) _
            And (SOperation.OperationType <> GSale.GDeclaration.EOperation.ReactivateCancelSale) Then

            ' The count is shown only when NumberOfPrinted is not -2 and RealNumberOfPrinted is
            ' zero or more.
            If (SOperation.NumberOfPrinted <> -2 AndAlso SOperation.RealNumberOfPrinted >= 0) Then
                s &= TabulEgal(MMessage.FindMessage(17, ELabel.ENbPrintTicket), NBRSPACE) & SOperation.RealNumberOfPrinted & vbCrLf
            End If
        End If

        s &= TabulEgal(MMessage.FindMessage(17, ELabel.EQuantity), NBRSPACE) & SOperation.Quantity & vbCrLf

        s &= TabulEgal(MMessage.FindMessage(17, ELabel.ETicketPrice), NBRSPACE) & GD.MainCurrency.FormatCurr(SOperation.TicketPrice.Value) & vbCrLf

        s &= TabulEgal(MMessage.FindMessage(17, ELabel.EAmount), NBRSPACE) & GD.MainCurrency.FormatCurr(SOperation.Amount.Value) & vbCrLf

        ' For main operations the total adds each linked ticket's quantity times its price to the
        ' operation amount. For example, an amount of 20 with linked tickets 2 × 5 and 1 × 3 gives
        ' 33.
        If GSL.IsMainOperation(SOperation.OperationType) Then
            totalAmount = SOperation.Amount.Value
            ok = SOperation.FindFirstSOperationLinkTicket(SOperationLinkTicket, True)
            Do While ok = True
                totalAmount = totalAmount + SOperationLinkTicket.Quantity * SOperationLinkTicket.TicketPrice.Value
                ok = SOperation.FindNextSOperationLinkTicket(SOperationLinkTicket)
            Loop
            s &= TabulEgal(MMessage.FindMessage(17, ELabel.EAmountWithLinkTicket), NBRSPACE) & GD.MainCurrency.FormatCurr(totalAmount) & vbCrLf
        End If

        s &= TabulEgal(MMessage.FindMessage(17, ELabel.ETaxRate), NBRSPACE) & SOperation.TaxRate.Value & "%" & vbCrLf

        s &= TabulEgal(MMessage.FindMessage(17, ELabel.EStartValidity), NBRSPACE) & SOperation.StartValidityDate.Value & vbCrLf
        ' The end of validity is written only when that date is not null; the start date is always
        ' written.
        If SOperation.EndValidityDate.DateIsNull = False Then
            s &= TabulEgal(MMessage.FindMessage(17, ELabel.EStopValidity), NBRSPACE) & SOperation.EndValidityDate.Value & vbCrLf
        End If

        ' The deposit line has no label column; it is the message alone, shown only for sale
        ' operations flagged as deposit.
        If SOperation.Deposit.Value = True And GSL.IsSaleOperation(SOperation.OperationType) Then
            s &= MMessage.FindMessage(17, ELabel.EDeposit) & vbCrLf
        End If
        ' For cancellations, the cash desk, model and user stored on the operation are shown as
        ' the cancelling ones. Model and user are added only when control ticket numbering is off.
        If GSL.IsCancelOperation(SOperation.OperationType) Then
            If SOperation.CashDeskCode.Value <> "" Then
                ok = GD.FindCashDesk(GDCompany.Code, SOperation.CashDeskCode, GDCashDesk)
                s &= TabulEgal(MMessage.FindMessage(17, ELabel.ECancelCashDeskCode), NBRSPACE) & GDCashDesk.Label.Value & " (" & SOperation.CashDeskCode.Value & ")" & vbCrLf
            End If
            If Not GD.GDConfig.UseControlTicketNumber.Value Then
                If (SOperation.CashDeskModelCode.Value <> "") Then
                    ok = GD.FindCashDeskModel(GDCompany.Code, SOperation.CashDeskModelCode, GDCashDeskModelCancel)
                    s &= TabulEgal(MMessage.FindMessage(17, ELabel.ECancelCashDeskModelCode), NBRSPACE) & GDCashDeskModelCancel.Label.Value & " (" & SOperation.CashDeskModelCode.Value & ")" & vbCrLf
                End If
                If SOperation.UserCode.Value <> "" Then
                    ok = GD.FindCashier(GDCompany.Code, SOperation.UserCode, GDCashierCancel)
                    s &= TabulEgal(MMessage.FindMessage(17, ELabel.ECancelUserCode), NBRSPACE) & GDCashierCancel.Name.Value & " " & GDCashierCancel.Surname.Value & " (" & SOperation.UserCode.Value & ")" & vbCrLf
                End If
            End If
        End If
        ' With control ticket numbering on, the control number is shown under the first-ticket
        ' label. Otherwise the first ticket number is shown, followed by the control number for
        ' non-cancel operations. A number of zero or less is never shown.
        If GD.GDConfig.UseControlTicketNumber.Value Then
            If (SOperation.NumControlTicket > 0) Then
                s &= TabulEgal(MMessage.FindMessage(17, ELabel.EFirstTicket), NBRSPACE) & SOperation.NumControlTicket & vbCrLf
            End If
        Else
            If (SOperation.NumFirstTicket > 0) Then
                s &= TabulEgal(MMessage.FindMessage(17, ELabel.EFirstTicket), NBRSPACE) & SOperation.NumFirstTicket & vbCrLf
                If (SOperation.NumControlTicket > 0 And GSL.IsCancelOperation(SOperation.OperationType) = False) Then
                    s &= TabulEgal(MMessage.FindMessage(17, ELabel.EControlTicket), NBRSPACE) & SOperation.NumControlTicket & vbCrLf
                End If
            End If
        End If
        ' The linked-ticket search is restarted from the first record because the total loop above
        ' may already have walked it.
        ok = SOperation.FindFirstSOperationLinkTicket(SOperationLinkTicket, True)

        If ok = True Then
            s &= vbCrLf
            s &= GB.Tabul(MMessage.FindMessage(17, ELabel.ELinkTicket), NBRSPACE) & vbCrLf
            Do While ok = True
                ' Each line is "  => ", the quantity padded to NBCODE, then the ticket code with
                ' its usage padded to 2, then the trimmed label.
                s &= "  => " & GB.Tabul(Trim(Str(SOperationLinkTicket.Quantity)), NBCODE) & SOperationLinkTicket.TicketCode.Value & GB.Tabul(Trim(Str(SOperationLinkTicket.Usage)), 2) & " " & Trim(SOperationLinkTicket.TicketLabel.Value) & vbCrLf
                ok = SOperation.FindNextSOperationLinkTicket(SOperationLinkTicket)
            Loop
        End If
        ' NumOrder starts at 0, so a dashed separator is written each time the record order
        ' changes. For example, orders 1, 1, 2 give a separator before the first and before the
        ' third record; a first record with order 0 gets none.
        ok = SOperation.FindFirstSSaleMoreInfo(SSaleMoreInfo, False, Nothing, 0)
        If ok = True Then
            NumOrder = 0
            s &= vbCrLf
            s &= GB.Tabul(MMessage.FindMessage(17, ELabel.EMoreInfo), NBRSPACE) & vbCrLf
            Do While ok = True
                If NumOrder <> SSaleMoreInfo.NumOrder Then
                    NumOrder = SSaleMoreInfo.NumOrder
                    s &= "     " & New String("—", 80) & vbCrLf
                End If
                GD.FindMoreInfo(GDCompany.Code, SSaleMoreInfo.Code, GDMoreInfo)
                s &= "     " & GB.Tabul(GDMoreInfo.Label.Value, NBLABEL) & " ( " & GB.Tabul(Trim(SSaleMoreInfo.Code.Value), 5) & ") : " & SSaleMoreInfo.Info.Value & vbCrLf
                ok = SOperation.FindNextSSaleMoreInfo(SSaleMoreInfo, False)
            Loop
        End If
        ' Print errors are listed only for types outside the same four excluded from the print
        ' count.
        If (SOperation.OperationType <> GSale.GDeclaration.EOperation.SaleNoReservation) _
            And (SOperation.OperationType <> GSale.GDeclaration.EOperation.CancelSaleNoReservation) _
            And (SOperation.OperationType <> GSale.GDeclaration.EOperation.CancelReservation) _
            And (SOperation.OperationType <> GSale.GDeclaration.EOperation.ReactivateCancelSale) Then
            ok = SOperation.FindFirstSError(SError)
            ' With no error records the jump skips the header and separator, so no empty error
            ' section appears.
            If ok = False Then GoTo QuitSError
            s &= vbCrLf
            s &= GB.Tabul(MMessage.FindMessage(17, ELabel.EErrors), NBRSPACE) & vbCrLf
            s &= "     " & New String("—", 80) & vbCrLf
            Do While ok = True
                SError.Label.Replace(vbCrLf, " ")
                ' The format "     000" indents five spaces and zero-pads the reference to three
                ' digits, so 7 shows as "     007", followed by the ticket number in parentheses.
                s &= VB6.Format(SError.ErrorInternalRef, "     000") & "(" & SError.TicketNumber & ") : "
                Dim printer As GDevice.GPrinter = GDevice.GPrinter.GetPrinter(SError.PrinterCode)
                ' Printer name, printer code and error code are added only when a printer is found
                ' for the error's printer code; the error label is always written.
                If printer IsNot Nothing Then
                    s &= printer.PrinterName & " (" & SError.PrinterCode & ") - "
                    s &= SError.ErrorCode & " - "
                End If
                s &= Trim(SError.Label.Value) & vbCrLf & vbCrLf
                ok = SOperation.FindNextSError(SError)
            Loop
QuitSError:
        End If

    End Sub


    ''' <summary>
    ''' Appends the payment section: optional contract customer with voucher, optional client with
    ''' order and family, then payment type, amount and payment more-info lines framed by underscore
    ''' rules.
    ''' </summary>
    Private Sub buildPaymentOperation(ByRef s As String)
        Dim ok As Boolean
        Dim GDPaymentType As New GData.GPaymentType
        Dim SOPaymentMoreInfo As New GSale.GSPaymentMoreInfo
        Dim GDContractCustomer As New GData.GContractCustomer
        Dim GGCLient As New GGCLient.GClient
        Dim GGCFamily As New GGCLient.GFamily
        Dim sClientName, sFamilyName As GBasic.GBString

        If SOperation.ContractCustomerCode.Value <> "" Then
            ok = GD.FindContractCustomer(SOperation.TicketCompanyCode, SOperation.ContractCustomerCode, GDContractCustomer)
            ' Unlike the sale layout, the contract customer code is written before the name, not
            ' in parentheses after it.
            s &= TabulEgal(MMessage.FindMessage(17, ELabel.EContractCustomer), NBRSPACE) & SOperation.ContractCustomerCode.Value & " " & GDContractCustomer.Name.Value & vbCrLf

            If SOperation.Voucher.Value <> "" Then
                s &= TabulEgal(MMessage.FindMessage(17, ELabel.EVoucher), NBRSPACE) & SOperation.Voucher.Value & vbCrLf
            End If
        End If

        If SOperation.ClientCode.Value <> "" Then
            ok = GGC.FindClient(SOperation.TicketCompanyCode, SOperation.ClientCode, GGCLient)
            s &= TabulEgal(MMessage.FindMessage(17, ELabel.EClient), NBRSPACE) & GGCLient.Name.Value & " " & GGCLient.SurName.Value & " (" & SOperation.ClientCode.Value & ")" & vbCrLf

            ' Here the order code appears only when a client code is present.
            If SOperation.OrderCode.Value <> "" Then
                s &= TabulEgal(MMessage.FindMessage(17, ELabel.EOrderCode), NBRSPACE) & SOperation.OrderCode.Value & vbCrLf
            End If

            sFamilyName = GGCLient.WhatIsFamily(GGCLient.CompanyCode, GGCLient.Code)
            If sFamilyName IsNot Nothing Then
                ok = GGC.FindFamily(SOperation.TicketCompanyCode, sFamilyName, GGCFamily)
                If ok = True Then
                    s &= TabulEgal(MMessage.FindMessage(17, ELabel.EFamily), NBRSPACE) & GGCFamily.Label.Value & " (" & GGCFamily.Code.Value & ")" & vbCrLf
                End If
            End If
        End If
        ok = GD.FindPaymentType(SOperation.PaymentTypeCode, GDPaymentType)
        s &= TabulEgal(MMessage.FindMessage(17, ELabel.EPaymentType), NBRSPACE) & GDPaymentType.Label.Value & vbCrLf
        ' The amount is the operation's ready-made Amountlabel text, not a value formatted here.
        s &= TabulEgal(MMessage.FindMessage(17, ELabel.EAmount), NBRSPACE) & SOperation.Amountlabel.Value & vbCrLf
        ' The frame of underscores is written only when at least one payment more-info record
        ' exists.
        ok = SOperation.FindFirstSPaymentMoreInfo(SOPaymentMoreInfo, Nothing)
        If ok = True Then
            s &= vbCrLf
            s &= GB.Tabul(MMessage.FindMessage(17, ELabel.EMoreInfo), NBRSPACE) & vbCrLf
            s &= "     " & New String("_", 80) & vbCrLf
            Do While ok = True
                s &= "     " & GB.Tabul(SOPaymentMoreInfo.Code.Value, NBCODE) & " " & SOPaymentMoreInfo.Info.Value & vbCrLf
                ok = SOperation.FindNextSPaymentMoreInfo(SOPaymentMoreInfo)
            Loop
            s &= "     " & New String("_", 80) & vbCrLf
        End If

    End Sub

    ''' <summary>
    ''' Walks every operation of SOperation's transaction and writes a numbered client block
    ''' whenever a non-payment operation brings a client code that differs from the last one
    ''' written. Each block lists only the "LCARD" more-info records.
    ''' </summary>
    Private Sub buildTransaction(ByRef s As String)
        Dim GDContractCustomer As New GData.GContractCustomer
        Dim SOperationTransaction As New GSale.GSOperation
        Dim SSaleMoreInfo As New GSale.GSSaleMoreInfo
        Dim GDMoreInfo As New GData.GMoreInfo
        Dim NumOrder As Short
        Dim GGCLient As New GGCLient.GClient
        Dim GGCFamily As New GGCLient.GFamily
        Dim GGCOrder As New GGCLient.GOrder
        Dim sClientName, sFamilyName As GBasic.GBString
        Dim labelType As New GBasic.GBString
        Dim relationClient As New GSClient
        Dim ok As Boolean
        Dim NumClient As Short
        Dim OldClientCode As New GBasic.GBString

        If Not String.IsNullOrEmpty(SOperation.ContractCustomerCode.Value) Then
            GD.FindContractCustomer(SOperation.CompanyCode, SOperation.ContractCustomerCode, GDContractCustomer)
            s &= TabulEgal(MMessage.FindMessage(17, ELabel.EContractCustomer), NBRSPACE) & GDContractCustomer.Name.Value & " (" & SOperation.ContractCustomerCode.Value & ")" & vbCrLf

            If Not String.IsNullOrEmpty(SOperation.Voucher.Value) Then
                s &= TabulEgal(MMessage.FindMessage(17, ELabel.EVoucher), NBRSPACE) & SOperation.Voucher.Value & vbCrLf
            End If
        End If

        ' OldClientCode is seeded with the first operation's client code, and a block needs a code
        ' different from OldClientCode, so with these values the first operation's client gets no
        ' block.
        ok = GSL.SCashState.FindFirstSOperationFromTransaction(SOperation.TransactionCode, False, SOperationTransaction)

        If ok = True Then
            NumClient = 0
            OldClientCode.Value = SOperationTransaction.ClientCode.Value
            Do While ok = True

                SMClient.GetClient(relationClient)
                SMRental.GetClient(relationClient)
                SMOrder.GetOrder(relationClient)

                ' Three conditions must all hold: a non-empty client code, a non-payment
                ' operation, and a code other than the previous one written. Consecutive
                ' operations of the same client therefore produce a single block.
                If SOperationTransaction.ClientCode.Value <> "" And (Not GSL.IsPaymentOperation(SOperationTransaction.OperationType)) And OldClientCode.Value <> SOperationTransaction.ClientCode.Value Then
                    GGC.FindClient(SOperationTransaction.CompanyCode, SOperationTransaction.ClientCode, GGCLient)
                    ' The label gets the running client number appended before padding. For
                    ' example, the first block written is numbered 0.
                    s &= TabulEgal(MMessage.FindMessage(17, ELabel.EClient) & " " & CStr(NumClient), NBRSPACE) & GGCLient.Name.Value & " " & GGCLient.SurName.Value & " (" & GGCLient.Code.Value & ")" & vbCrLf

                    If GGCLient.CExternalRef.Value <> "" Then
                        s &= TabulEgal(MMessage.FindMessage(17, ELabel.ERef1Client), NBRSPACE) & GGCLient.CExternalRef.Value & vbCrLf
                    End If

                    sFamilyName = GGCLient.WhatIsFamily(GGCLient.CompanyCode, GGCLient.Code)
                    If sFamilyName IsNot Nothing Then
                        ok = GGC.FindFamily(SOperationTransaction.CompanyCode, sFamilyName, GGCFamily)
                        If (ok) Then
                            s &= TabulEgal(MMessage.FindMessage(17, ELabel.EFamily), NBRSPACE) & GGCFamily.Label.Value & " (" & GGCFamily.Code.Value & ")" & vbCrLf
                        End If
                        If GGCFamily.FExternalRef.Value <> "" Then
                            s &= TabulEgal(MMessage.FindMessage(17, ELabel.ERef2Client), NBRSPACE) & GGCFamily.FExternalRef.Value & vbCrLf
                        End If
                    End If

                    If SOperationTransaction.OrderCode.Value <> "" Then
                        s &= TabulEgal(MMessage.FindMessage(17, ELabel.EOrderCode), NBRSPACE) & SOperationTransaction.OrderCode.Value & vbCrLf
                    End If

                    ' Only more-info records of type "LCARD" are listed for each client.
                    labelType.Value = "LCARD"
                    ok = SOperationTransaction.FindFirstSSaleMoreInfo(SSaleMoreInfo, False, labelType, 0)
                    If ok = True Then
                        NumOrder = 0
                        Do While ok = True
                            If NumOrder <> SSaleMoreInfo.NumOrder Then
                                NumOrder = SSaleMoreInfo.NumOrder
                                s &= "     " & New String("—", 80) & vbCrLf
                            End If
                            GD.FindMoreInfo(SOperationTransaction.CompanyCode, SSaleMoreInfo.Code, GDMoreInfo)
                            s &= "     " & GB.Tabul(GDMoreInfo.Label.Value, NBLABEL) & " ( " & GB.Tabul(Trim(SSaleMoreInfo.Code.Value), 5) & ") : " & SSaleMoreInfo.Info.Value & vbCrLf
                            ok = SOperationTransaction.FindNextSSaleMoreInfo(SSaleMoreInfo, False)
                        Loop
                    End If

                    OldClientCode.Value = SOperationTransaction.ClientCode.Value
                    NumClient += 1
                End If

                ok = GSL.FindNextSOperationFromTransaction(SOperationTransaction)
                ' A dashed separator follows when another operation remains and more than one
                ' client block has been written.
                If ok And NumClient > 1 Then
                    s &= "     " & New String("—", 80) & vbCrLf
                End If

            Loop

        End If

    End Sub

    ''' <summary>
    ''' Writes the reservation section. When a contract customer exists it prints that customer and
    ''' voucher. Otherwise it parses the client label, external reference, card and voucher out of
    ''' the second line onward of the operation's Label text.
    ''' </summary>
    Private Sub zoomTransaction(ByRef s As String)
        Dim GDContractCustomer As New GData.GContractCustomer
        Dim srow As String
        Dim pos1, pos2, pos3, pos4 As Short
        Dim libellerClient, [lib], externalreff As String
        Dim voucher As New GBasic.GBString
        If SOperation.ContractCustomerCode.Value <> "" Then
            GD.FindContractCustomer(SOperation.CompanyCode, SOperation.ContractCustomerCode, GDContractCustomer)
            s &= TabulEgal(MMessage.FindMessage(17, ELabel.EContractCustomer), NBRSPACE) & GDContractCustomer.Name.Value & " (" & SOperation.ContractCustomerCode.Value & ")" & vbCrLf

            If SOperation.Voucher.Value <> "" Then
                s &= TabulEgal(MMessage.FindMessage(17, ELabel.EVoucher), NBRSPACE) & SOperation.Voucher.Value & vbCrLf
            End If
        Else

            libellerClient = ""
            [lib] = ""
            externalreff = ""
            voucher.Value = ""

            ' recuperer les libelle (id, libeller, numero de carte) du client, à partir du libellé de la billetterie
            srow = SOperation.Label.Value
            ' Nothing is parsed when the label has no line break; the two characters of vbCrLf are
            ' skipped to reach the next line.
            pos1 = InStr(srow, vbCrLf) 'la ligne suivante dans le libeller est la resa
            If pos1 <> 0 Then
                srow = Mid(srow, pos1 + 2) 'deux charete à sauter après la 1ère ligne
                pos2 = InStr(srow, " ") ' 1 er espace après le nom
                pos3 = InStr(srow, "#") ' 1 er diese avant le numéro de la carte
                pos4 = InStr(srow, "(") ' la 1ère parenthese avant le vaucher
                ' Without a space after the first line there is no client label, so nothing is
                ' written.
                If pos2 <> 0 Then 'si le client est identifié alors on trouve son libellé
                    libellerClient = Strings.Left(srow, pos2 - 1)
                    ' on a déjà le nom du client dans libellerClient et on doit trouver l( externalreff avant aprés le #
                    srow = Strings.Right(srow, Len(srow) - pos2)
                    pos3 = InStr(srow, "#")
                    pos4 = InStr(srow, "(")
                    ' mais il faut d'abord verifier la présence
                    ' d'un numéro de carte et d'un vaucher
                    If (pos3 <> 0) And (pos4 <> 0) Then
                        'on a les deux
                        externalreff = Strings.Left(srow, pos3 - 1) 'extenalref est avant le diese
                        ' With both '#' and '(', for example "C12 REF#Gold (V12)", the client is
                        ' "C12" and the external reference is "REF". The rest becomes "Gold
                        ' (V12)".
                        srow = Strings.Right(srow, Len(srow) - pos3) 'on retire alors tout ce qui est avant le voucher
                        pos4 = InStr(srow, "(")
                        ' The voucher is taken as the characters after '(' with the same length as
                        ' externalreff, giving "V12" in the example.
                        voucher.Value = Mid(srow, pos4 + 1, Len(externalreff))  'le voucher est juste après la parenthese jusqu'à la longeur de externalref
                        ' The card label is what precedes the space and parentheses around the
                        ' voucher, "Gold" in the example.
                        [lib] = Strings.Left(srow, Len(srow) - Len(voucher.Value) - 3) 'et le libelle de la carte est avant le voucher à moins du el'espace, la parenthese et la fermeture de la parenthese
                    Else
                        ' With '#' but no '(', for example "C12 REF#Gold", the rest "REF#Gold"
                        ' gives the card label "Gold" and the external reference "REF".
                        If pos3 <> 0 Then 'si la carte et le vaucher n'existent pas, mais qu'il y a le #
                            [lib] = Mid(srow, pos3 + 1, Len(srow) - pos4 - 3)
                            externalreff = Strings.Left(srow, Len(srow) - Len([lib]) - 1)
                        Else
                            ' With '(' but no '#', for example "C12 REF (V12)", the voucher
                            ' "(V12)" is cut from the rest, the external reference "REF" is what
                            ' precedes it, and the parentheses are then removed.
                            If pos4 <> 0 Then 'si le #, est la carte n'existent pas, mais qu'il y a "  ("
                                voucher.Value = Mid(srow, pos4)
                                externalreff = Strings.Left(srow, Len(srow) - Len(voucher.Value) - 1)

                                voucher.Replace("(", "")
                                voucher.Replace(")", "")
                            Else
                                'si aucun de # et  "  (" n'existent, alors le client n'est pas identifié, le libellerClient contient juste le client
                                externalreff = srow
                            End If
                        End If
                    End If

                End If

                ' The client line shows the external reference followed by the client label in
                ' parentheses, for example "REF (C12)"; the voucher is shown under the order code
                ' label.
                If libellerClient <> "" Then
                    s &= TabulEgal(MMessage.FindMessage(17, ELabel.EClient), NBRSPACE) & externalreff & " (" & libellerClient & ")" & vbCrLf
                End If
                If [lib] <> "" Then
                    s &= TabulEgal(MMessage.FindMessage(17, ELabel.ECardClient), NBRSPACE) & [lib] & vbCrLf
                End If
                If voucher.Value <> "" Then
                    s &= TabulEgal(MMessage.FindMessage(17, ELabel.EOrderCode), NBRSPACE) & voucher.Value & vbCrLf
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' VB6.Format with "!" and Nbr "@" placeholders fills from the left, so shorter text is
    ''' left-aligned and padded with spaces to Nbr characters. For example, "Quantity" with 37
    ''' becomes "Quantity" plus 29 spaces, then "= ".
    ''' </summary>
    Function TabulEgal(ByVal Text_Renamed As String, ByVal Nbr As Short) As String
        Dim newText As String

        newText = VB6.Format(Text_Renamed, "!" & New String("@", Nbr)) & "= "

        TabulEgal = newText

    End Function

    ''' <summary>
    ''' Writes the Cancel flag back as it was read, so this handler does not block closing.
    ''' </summary>
    Private Sub frmDetail_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		Dim Cancel As Short = eventArgs.Cancel
		
		eventArgs.Cancel = Cancel
	End Sub
	
	Private Sub txtDetail_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtDetail.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		' Integer division by &H10000 moves the Shift, Control and Alt flags of KeyData down to
		' the values 1, 2 and 4.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
	End Sub
	
	''' <summary>
	''' Marks every typed character as handled, so nothing can be typed into the report; navigation
	''' and selection keys raise no KeyPress and keep working.
	''' </summary>
	Private Sub txtDetail_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDetail.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		KeyAscii = 0
		eventArgs.Handled = KeyAscii = 0
	End Sub
End Class
