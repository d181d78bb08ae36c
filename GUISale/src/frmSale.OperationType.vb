' Drives the sale form through transaction changes and operation types, and loads the payment
' types it offers. UpdateTransactionCode either closes the previous transaction (bill type) or
' restarts the rental, client and order modules for the current one, then leaves the form in a new
' operation type. UpdateOperationType picks the operation combo domain, shows the matching frame
' and prepares the chosen type. Payment and repayment can switch to each other, or call back into
' UpdateTransactionCode, depending on the sign of TotalAmount. ContractCustomerUpdatePaymentType
' chooses the payment type and prefilled amount for contract customers. LoadPaymentType rebuilds
' the payment combos and their keyboard tape shortcuts, and all of these work on the shared
' GGlobal.SOperation.
Option Strict Off
Option Explicit On

Imports GSale.GSaleEnum

Imports GUI
Imports GSale
Imports GBasic
Imports GUISale.GDeclaration
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Imports GSale.GDeclaration.EOperation
Imports GSale.GDeclaration.ETransaction
Imports GData

Partial Friend Class frmSale
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Moves the form to transaction NewValue. The tmrSale timer is off for the whole update and
    ''' comes back on at the end only if printing is enabled. For the bill type, the transaction
    ''' being closed is NewValue - 1. By that point SOperation.TransactionCode already holds
    ''' NewValue. Called with 6, for example, the card write, stock update and automatic invoice all
    ''' target transaction 5.
    ''' </summary>
    Public Sub UpdateTransactionCode(ByRef NewValue As Short, Optional ByVal DoNotDisplayThanks As Boolean = False)
        Dim InternalRefPayment As Integer
        Dim SOperationNext As New GSOperation
        Dim MyStartValidityDate As New GBDate
        Dim NewInternalRef As Integer

        ' ticket en attente lors de l'impression
        GGlobal.SMOrder.SaleToOrder(NewValue)

        ' The timer stays off until the end of the method, where it is enabled again only when
        ' PrintEnabled is true.
        tmrSale.Enabled = False
        ' mise à jour du numéro de transaction
        GGlobal.SOperation.TransactionCode = NewValue

        ' en mode correction
        EditTransactionCode = NewValue

        ' The same code is now held in SOperation.TransactionCode, EditTransactionCode and
        ' MyTransactionCode, and later code reads each of them.
        MyTransactionCode = NewValue

        ' The frame caption is message (1,67) followed by the new transaction code.
        fraTransaction.Text = GGlobal.MMessage.FindMessage(1, 67) & " " & GGlobal.SOperation.TransactionCode

        ChangeDate()
        ' The start validity date is saved after ChangeDate, so the bill branch can copy it onto
        ' the fresh GSOperation it creates.
        MyStartValidityDate.Value = GGlobal.SOperation.StartValidityDate.Value
        GGlobal.SOperation.CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
        ' MyPaymentCurrency is reset to the main currency here. The term and voucher calculations
        ' in ContractCustomerUpdatePaymentType read it.
        GDataGDGlobal_definst.GD.FindCurrency(GDataGDGlobal_definst.GD.MainCurrency.CompanyCode, GDataGDGlobal_definst.GD.MainCurrency.Code, MyPaymentCurrency)
        GGlobal.SOperation.TicketCode.Value = ""

        ' A bill type means the previous transaction is being finalised. Any other type only
        ' restarts the data modules for the current transaction code.
        Select Case GGlobal.SOperation.OperationType

            '---------------------------------------------------------------------------------------
            ' facture/avoir
            '---------------------------------------------------------------------------------------
            Case EOBill
                ' validation de la transaction
                ' déverouille le champ client et commande
                LockComboContractCustomer(False)
                ' Subtracting 1 is needed because TransactionCode was set to NewValue above. The
                ' magnetic card and the stock are both written for the closed transaction.
                GGlobal.SMMagCard.WriteCard(GGlobal.SOperation, GGlobal.SOperation.TransactionCode - 1, False)
                GGlobal.SMStock.UpdateTransactionStock(GGlobal.SOperation.TransactionCode - 1)
                ' Or is not short-circuiting, so FindNextOperation always runs. If it finds
                ' nothing, SOperationNext stays a new GSOperation. A new operation is started
                ' unless the next operation is itself a bill, which is the credit note without an
                ' invoice case.
                If Not GSaleGSLGlobal_definst.GSL.FindNextOperation(SOperationNext) Or SOperationNext.OperationType <> EOBill Then
                    ' impression automatique
                    If GGlobal.SConfig.AutomaticInvoicing And NewValue > 1 Then
                        ' The NewValue > 1 guard keeps the invoiced transaction number at 1 or
                        ' more. Invoicing for transaction 0 never happens.
                        EditTransactionInvoicing(NewValue - 1, GUI.GReportViewer.DestinationEnum.Pic)
                    End If

                    ' l'avoir s'incrémente avec la facture.
                    InternalRefPayment = GGlobal.SOperation.InternalRef
                    ' nouveau toperation
                    GGlobal.SOperation = New GSOperation
                    GGlobal.SOperation.OperationType = EOBill
                    ' The internal reference carries on from the replaced operation. It is
                    ' captured before SOperation is replaced: a previous InternalRef of 41 gives
                    ' the new operation 42.
                    GGlobal.SOperation.InternalRef = InternalRefPayment + 1
                    GGlobal.SOperation.TransactionCode = NewValue

                    ' The fresh operation is registered in add-new mode before the rental, client
                    ' and order modules start their new transactions.
                    GGlobal.MGUISale.AddNewUpdateSOperation(GGlobal.SOperation, GDeclaration.EAddNewUpdateSOperation.EAddNewMode, True)

                    ' massif de location.
                    GGlobal.SMRental.NewTransaction()
                    ' massif des clients
                    GGlobal.SMClient.NewTransaction()
                    ' massif de la gestion des commandes
                    GGlobal.SMOrder.NewTransaction()
                    UpdateSOperationTransaction(False)
                    ' The saved date and the main currency code are put back onto the new
                    ' operation. Otherwise the replacement GSOperation would not carry the values
                    ' set at the start of this method.
                    GGlobal.SOperation.StartValidityDate.Value = MyStartValidityDate.Value
                    GGlobal.SOperation.CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value


                    ' This flag is true only with a dongle present, printing disabled and
                    ' FirstTime false.
                    bCheckDongleNoPrint = GGlobal.UI.bWithDongle And (Not GGlobal.UI.PrintEnabled()) And (Not FirstTime)
                    If DoNotDisplayThanks = False Then GGlobal.SMDisplay.Display(GGlobal.MMessage.FindMessage(1, 97), "")

                Else
                    ' avoir sans facture.

                    UpdateSOperationTransaction(False)

                End If
                ' After a bill, the type drops back to EONone on either branch, so the next entry
                ' starts as a sale.
                GGlobal.SOperation.OperationType = EONone
                ' màj du societycode
                UpdateTicketCompanyCode(GGlobal.UI.CompanyCode.Value, True)

                SetFocusOperationType()
                ' The print path runs when printing is enabled and a previous transaction exists.
                ' It edits every operation of TransactionCode - 1 with the tape keyboard disabled.
                ' Without printing, the main rental screen is shown instead, except on the first
                ' pass.
                If GGlobal.UI.PrintEnabled() And GGlobal.SOperation.TransactionCode > 1 Then

                    ' edition de toutes les ops de la transaction
                    EditTransactionCode = GGlobal.SOperation.TransactionCode - 1

                    ' desinhibition du clavier
                    ' end of 1st step edition
                    GGlobal.MTape.SetAllEnabled(False)

                    ' WaitEndPrint is set before EditAllOperations, so the wait state is already
                    ' in place while the edit runs.
                    WaitEndPrint = True

                    EditAllOperations(EditTransactionCode)

                    ' is there an operation to do ?
                    If GSaleGSLGlobal_definst.GSL.FindSOperationInProcess(EditTransactionCode, 0, NewInternalRef, SOperationNext) Then
                        ' The controls come back only if FindSOperationInProcess reports an
                        ' operation still pending for the edited transaction.
                        ControlDisabled(False)
                    End If

                    ' Only ESC and StopPrint are re-enabled after SetAllEnabled(False), which
                    ' leaves the user a way to interrupt printing.
                    GGlobal.MTape.SetEnabled(0, "ESC", True)
                    GGlobal.MTape.SetEnabled(0, "StopPrint", True)
                ElseIf Not FirstTime Then
                    GGlobal.SMRental.ShowMainRental()
                End If

                ' fin de la validation.

                '---------------------------------------------------------------------------------------
                ' paiement
                '---------------------------------------------------------------------------------------
            Case Else
                ' reinit les massifs de données
                GGlobal.SMRental.Restart((GGlobal.SOperation.TransactionCode))
                ' The extra parentheses make VB pass a copy of TransactionCode. A ByRef parameter
                ' therefore cannot change SOperation.
                GGlobal.SMClient.Restart((GGlobal.SOperation.TransactionCode))
                GGlobal.SMOrder.Restart((GGlobal.SOperation.TransactionCode))
                ' mise à jour du montant de la transaction pour affichage de la différence.
                UpdateAmount()
                ' Payment and repayment default to the first entry of cboPaymentTypeCode.
                ' LoadPaymentType fills that combo in DisplayOrder.
                If (GGlobal.SOperation.OperationType = EOPayment) Or (GGlobal.SOperation.OperationType = EORePayment) Then
                    GGlobal.SOperation.PaymentTypeCode.Value = VB6.GetItemString(cboPaymentTypeCode, 0)
                End If
                ' màj du societycode
                UpdateTicketCompanyCode(GGlobal.UI.CompanyCode.Value, True)

                ' With bRefresh True, UpdateOperationType only sets the operation combo's bound
                ' text and returns before the frame and per-type setup.
                UpdateOperationType((GGlobal.SOperation.OperationType), True)
        End Select

        ' erreur en cours.
        SError = New GSError

        'add card carac : add company code and cash select code
        SError.CompanyCode.Value = GGlobal.SOperation.CompanyCode.Value
        ' A new GSError is built for the current transaction. It copies the company, cash state,
        ' internal reference and transaction code, and starts with ticket number and error
        ' reference at 0.
        SError.SCashState_InternalRef.Value = GGlobal.SOperation.SCashState_InternalRef.Value
        SError.InternalRef = GGlobal.SOperation.InternalRef
        SError.TransactionCode = GGlobal.SOperation.TransactionCode
        SError.TicketNumber = 0
        SError.ErrorInternalRef = 0


        ' The grid is redrawn after the operation and error state are settled.
        UpdateGrid(False)
        ' print enabled.
        If GGlobal.UI.PrintEnabled() Then
            tmrSale.Enabled = True
        End If

        ' The order list is redisplayed last, after the timer decision.
        GGlobal.SMOrder.ReShowOrderList()
    End Sub
    ''' <summary>
    ''' Applies operation type NewValue to the form. It first sets the contract customer lock and
    ''' the operation combo domain. With bRefresh it then stops after setting the combo's bound
    ''' text. Otherwise it shows the matching frame and prepares the type. Payment and repayment can
    ''' recurse into each other or call UpdateTransactionCode when the balance makes them pointless.
    ''' </summary>
    Public Sub UpdateOperationType(ByRef NewValue As GSale.GDeclaration.EOperation, Optional ByVal bRefresh As Boolean = True)
        Dim i As Short
        Dim iFrame As Integer
        Dim SOperationNext As New GSOperation
        Dim iOperation As Short
        Dim NewOperation As GSale.GDeclaration.EOperation

        ' These three buttons start disabled. Only the payment and repayment branches enable Add
        ' again.
        cmdAdd.Enabled = False
        cmdModify.Enabled = False
        cmdDelete.Enabled = False
        GGlobal.SOperation.OperationType = NewValue

        ' SOperationNext is read later, at the EONone check and the voucher domain choice, even
        ' when nothing was found. In that case it is a fresh GSOperation.
        If GSaleGSLGlobal_definst.GSL.FindNextOperation(SOperationNext) Then
            ' We wan to block user:
            ' - if a ticket has been delivered and the next operation will be
            ' on da same ticketcode.
            ' - Order manage.
            If (SOperationNext.TransactionCode = GGlobal.SOperation.TransactionCode And SOperationNext.OperationType <> EOBill) Or GGlobal.SOperation.OrderCode.Value <> "" Then
                ' The contract customer and order fields are locked in two cases: the next
                ' operation is in the same transaction and is not a bill, or an order code is
                ' present.
                EnabledContractCustomer(False)
            Else
                EnabledContractCustomer(True)
            End If
        Else
            EnabledContractCustomer(True)
        End If
        ' operation is done never after eob
        If GGlobal.SOperation.OperationType = EONone AndAlso (IsOrderEntry() And SOperationNext.OperationType = EOBill) Then
            GGlobal.SOperation.OperationType = EOReturn
        End If

        Select Case GGlobal.SOperation.OperationType
            ' These types leave iOperation at 0 and NewOperation at the enum's zero value, and
            ' both are used in the domain check below.
            Case EOAdvance, EODeposit, EOBill, EOCancellation
                ' 70 vente
            Case EOPayment
                ' iOperation is the domain number that is handed to GEcboOperation. NewOperation
                ' is the type kept if that domain has to change.
                iOperation = 5
                NewOperation = EOPayment

                ' 70 avoir
            Case EORePayment
                iOperation = 6
                NewOperation = EORePayment

                '---------------------------------------------------------------------------------------
                ' vente
                '---------------------------------------------------------------------------------------
            Case EONone, EOAppointment, EOReturn, EOUsageOrder

                ' le card code ski cou est cliquable si vente ou
                ' si version card ou pas avec vente et première opération du tt (ou comm).
                ' end of card
                'Edtp361: Order Entry
                If IsOrderEntry() And Not GSaleGSLGlobal_definst.GSL.IsSaleOperation(SOperationNext.OperationType) Then
                    ' In order entry, when the next operation is not a sale, the voucher domain is
                    ' used. Otherwise the sale domain is used. When an order code is present, the
                    ' NoCancel variant of either domain is chosen.
                    iOperation = IIf(GGlobal.SOperation.OrderCode.Value = "", DomainOperationVoucher, GDeclaration.EUISaleDomain.EUISDOperationVoucherNoCancel)
                Else
                    iOperation = IIf(GGlobal.SOperation.OrderCode.Value = "", DomainOperationSale, GDeclaration.EUISaleDomain.EUISDOperationSaleNoCancel)
                End If
                NewOperation = EONone
        End Select

        ' à la création de combo operation, il faut selectionner le bon domaine
        If CDbl(GEcboOperation.Domain) <> iOperation Then
            GEcboOperation.Domain = CStr(iOperation)
            ' An empty bound text after the domain change forces the refresh path, so the combo
            ' always gets a selection.
            If GEcboOperation.BoundText = "" Then
                bRefresh = True
            End If

            GGlobal.SOperation.OperationType = NewOperation
        End If

        ' Setting BoundText and exiting skips the frame switch and all per-type preparation below.
        If bRefresh Then
            GEcboOperation.BoundText = CStr(GGlobal.SOperation.OperationType)
            Exit Sub
        End If

        ' MyfraOperation maps the type to a frame index. Only that frame is shown and brought to
        ' the front. If no index matches, every frame is hidden.
        iFrame = MyfraOperation(GGlobal.SOperation.OperationType)

        For i = 0 To fraOperation.Count() - 1
            If i = iFrame Then
                fraOperation(i).Visible = True
                fraOperation(i).BringToFront()
            Else
                fraOperation(i).Visible = False
            End If
        Next i
        ' The form is repainted after the frame switch, before the per-type setup runs.
        Me.Refresh()

        Select Case GGlobal.SOperation.OperationType
            Case EOAdvance, EODeposit, EOBill, EOCancellation

            ' A payment is checked against the last operation of the transaction. If OKPayment
            ' rejects it, the form falls back to EONone through a refresh call.
            Case EOPayment
                ' paiement
                GSaleGSLGlobal_definst.GSL.FindLastOperation(SOperationNext)

                ' vérif OK paiement
                If Not OKPayment(SOperationNext) Then
                    GGlobal.SOperation.OperationType = EONone
                    UpdateOperationType((GGlobal.SOperation.OperationType), True)
                    Exit Sub
                End If
                ' When the last operation is not a bill, the sign of TotalAmount decides what
                ' happens. Zero closes the transaction by calling UpdateTransactionCode with code
                ' + 1. A negative total such as -12.5 switches to repayment. After a bill, the
                ' amount field accepts negative values.
                If SOperationNext.OperationType <> EOBill Then
                    mskAmountPay.Negative = False
                    If GDataGDGlobal_definst.GD.MainCurrency.IsZero(TotalAmount) Then
                        mskAmountPay.Text = ""
                        lblPayCurrency.Text = ""
                        GGlobal.SOperation.OperationType = EOBill
                        UpdateTransactionCode(GGlobal.SOperation.TransactionCode + 1)
                        Exit Sub
                    ElseIf TotalAmount < 0 Then
                        mskAmountPay.Text = ""
                        lblPayCurrency.Text = ""
                        GGlobal.SOperation.OperationType = EORePayment
                        UpdateOperationType((GGlobal.SOperation.OperationType), True)
                        Exit Sub
                    End If
                Else
                    mskAmountPay.Negative = True
                End If

                ' le bouton add est enabled uniquement si un montant saisi.
                If GBasicGBGlobal_definst.GB.StringToDouble(mskAmountPay.Text) <> 0 Then
                    cmdAdd.Enabled = True
                Else
                    cmdAdd.Enabled = False
                End If

                SetEnabledTape(True)
                ' The payment type and a possible prefilled amount come from the contract customer
                ' rules.
                ContractCustomerUpdatePaymentType(EOPayment)

                ' Focus moves to the amount field only when OKSetFocus allows it.
                If OKSetFocus Then GUIGUIGlobal_definst.GU.SetFocus(mskAmountPay)

                ' remboursement
            Case EORePayment
                ' existe t'il des lignes non réglées ?
                If GDataGDGlobal_definst.GD.MainCurrency.IsZero(TotalAmount) Then
                    mskAmountRePay.Text = ""
                    lblRepayCurrency.Text = ""
                    GGlobal.SOperation.OperationType = EOBill
                    UpdateTransactionCode(GGlobal.SOperation.TransactionCode + 1)
                    Exit Sub
                ElseIf TotalAmount > 0 Then
                    mskAmountRePay.Text = ""
                    lblRepayCurrency.Text = ""
                    GGlobal.SOperation.OperationType = EOPayment
                    UpdateOperationType((GGlobal.SOperation.OperationType), True)
                    Exit Sub
                End If

                ' automatic reimbursement only if last operation is payment.
                Dim bHasClicAdd As Boolean
                ' bHasClicAdd starts False. Only automatic mode with a payment as the last
                ' operation selects cash and sets it, and the refund is then triggered at the end
                ' of this branch.
                If GGlobal.SConfig.Automatic Then
                    GSaleGSLGlobal_definst.GSL.FindLastOperation(SOperationNext)

                    If SOperationNext.OperationType = EOPayment Then
                        ' mise à jour cash car par défaut on veut cash.
                        UpdatePaymentType(GDataGDGlobal_definst.GD.GDConfig.CashPayment_Code.Value, True)
                        bHasClicAdd = True
                    Else
                        bHasClicAdd = False
                    End If
                End If

                ' Without the automatic refund, the payment type follows the contract customer
                ' rules instead.
                If Not bHasClicAdd Then
                    ' mise à jour du type de paiement / contrat.
                    ContractCustomerUpdatePaymentType(EORePayment)
                End If

                ' le bouton add est enabled uniquement si un montant saisi.
                cmdAdd.Enabled = True
                ' affichage de l'écran.

                SetEnabledTape(True)
                If OKSetFocus Then GUIGUIGlobal_definst.GU.SetFocus(mskAmountRePay)

                If bHasClicAdd Then
                    ' The automatic Add click comes after the tape is enabled and focus is set, so
                    ' it runs with the repayment screen ready.
                    cmdAdd.PerformClick()
                End If

                ' vente
            Case EONone, EOAppointment, EOReturn, EOUsageOrder
                ' Sale-like types reset currency, ticket, quantity (to MinQuantity) and discount.
                ' The voucher field is cleared only when the operation holds no voucher.
                GGlobal.SOperation.CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
                GGlobal.SOperation.TicketCode.Value = ""
                GGlobal.SOperation.Quantity = MinQuantity
                GGlobal.SOperation.DiscountRate.Value = 0
                mskQuantity.Text = CStr(GGlobal.SOperation.Quantity)
                mskStartValidityDate.Text = GGlobal.SOperation.StartValidityDate.DateFormatString()
                If GGlobal.SOperation.Voucher.Value = "" Then
                    mskVoucher.Text = ""
                End If

                SetEnabledTape(True)
                ' The ticket code is cleared on screen as well, matching the empty TicketCode set
                ' above.
                UpdateTicketCode("", True, True)
                If OKSetFocus Then SetFocusSale()
        End Select


        ' ColorGrid makes this a one-time action: the grid takes focus on the first pass only.
        If Not ColorGrid Then
            ColorGrid = True
            GUIGUIGlobal_definst.GU.SetFocus(TDBGridSale)
        End If

        ' The combo's background colour follows the current operation type.
        GEcboOperation.BackColor = GetBackColorOperationType(GGlobal.SOperation.OperationType)


        ' Rental enabled throught pass : do not display fidelity number button.
        If GGlobal.SMRental.IsRentalAllowed Then
            EnabledControlOfFrame(fraTransaction, cmdFidelity, GGlobal.SMRental.EnabledRental(GGlobal.SOperation))
        ElseIf GGlobal.SMClient.IsClientAllowed Then
            EnabledControlOfFrame(fraTransaction, cmdFidelity, GGlobal.SMClient.EnabledClient(GGlobal.SOperation, Nothing, Nothing))
            If GGlobal.SMClient.IsFamilyAllowed Then
                EnabledControlOfFrame(fraTransaction, cmdFamily, GGlobal.SMClient.EnabledClient(GGlobal.SOperation, Nothing, Nothing))
            End If
        End If
        ' End of Rental enabled.

        EnabledControlOfFrame(fraTransaction, cmdOrder, GGlobal.SMOrder.EnabledOrder(GGlobal.SOperation))

        ' The TempoSki button depends on both the operation and TotalAmount, so it is evaluated
        ' after the amount-driven switches above.
        EnabledControlOfFrame(fraTransaction, cmdTempoSki, GGlobal.SMTemposki.EnabledTemposki(GGlobal.SOperation, TotalAmount))
        ' Si magCard/Tempo accessible: on enable Mag et Tempo button.
        GGlobal.SMMagCard.RefreshMagCardButton()
    End Sub

    ''' <summary>
    ''' Chooses the payment type and may prefill an amount, only for a contract customer without an
    ''' order code. MyCurrencyRate starts at 1 and is passed to the term calculations. A zero value
    ''' afterwards turns off the term payment choice, the prefill and the automatic Add click.
    ''' </summary>
    Private Sub ContractCustomerUpdatePaymentType(ByRef PaymentOperationType As Object)
        Dim SOperationNext As New GSOperation
        Dim DueAmount, ReleasedAmount As Double
        Dim DueLine, ReleasedLine As Double
        Dim MyCurrencyRate As Double
        Dim bFound As Boolean
        Dim MyTicketGroup As Dictionary(Of GBasic.GTicketCodeUsage, GData.GTicket) 'Edtp361

        ' preparation de la structure de stockage des tickets du customer
        MyTicketGroup = New Dictionary(Of GTicketCodeUsage, GData.GTicket) 'Edtp361

        MyCurrencyRate = 1
        ' With no contract customer, or with an order code, only the current payment type is
        ' re-applied.
        If Not String.IsNullOrEmpty(GGlobal.SOperation.ContractCustomerCode.Value) AndAlso String.IsNullOrEmpty(GGlobal.SOperation.OrderCode.Value) Then

            ' lecture de la premiere avance ou acompte.

            bFound = GSaleGSLGlobal_definst.GSL.FindLastOperation(SOperationNext)

            ' A ticket group is built, and term vouchers or term amounts are calculated, only when
            ' the customer cannot pay at the cash desk and has a payment group.
            If MyContractCustomer.CashDeskPayment.Value = False AndAlso Not String.IsNullOrEmpty(MyContractCustomer.PaymentGroup_Code.Value) Then
                Call InitPaymentTicketGroup(MyContractCustomer, MyTicketGroup)

                ' module bon caisse
                If IsOrderEntry() Then
                    Call GSaleGSLGlobal_definst.GSL.CalculateTermVoucher(MyTicketGroup, GGlobal.SOperation.TransactionCode, GDataGDGlobal_definst.GD.MainCurrency, MyPaymentCurrency, DueLine, MyCurrencyRate)
                Else
                    Call GSaleGSLGlobal_definst.GSL.CalculateTermAmount(MyTicketGroup, GGlobal.SOperation.TransactionCode, GDataGDGlobal_definst.GD.MainCurrency, MyPaymentCurrency, DueAmount, MyCurrencyRate)
                End If
            End If

            ' If the last operation is not a payment or repayment, term payment is selected and
            ' PaymentNeverUse is cleared. A later payment with term still selected and
            ' PaymentNeverUse false switches to cash and sets the flag. So the first payment after
            ' sale lines uses term, and the next one uses cash.
            If MyContractCustomer.CashDeskPayment.Value = False AndAlso MyCurrencyRate <> 0 Then
                ' The payment type is term payment only if: 
                ' - The contract customer can not pay at Cash Desk.
                ' - 1 and only one reduction can be apply by transaction.
                ' - There some a priori no line not released on this contract customer.
                ' - It is the first release of voucher on line.
                If SOperationNext.OperationType <> EOPayment AndAlso SOperationNext.OperationType <> EORePayment Then
                    PaymentNeverUse = False

                    UpdatePaymentType(GDataGDGlobal_definst.GD.GDConfig.TermPayment_Code.Value, True)
                ElseIf (GGlobal.SOperation.PaymentTypeCode.Value = GDataGDGlobal_definst.GD.GDConfig.TermPayment_Code.Value) AndAlso Not PaymentNeverUse Then
                    PaymentNeverUse = True

                    UpdatePaymentType(GDataGDGlobal_definst.GD.GDConfig.CashPayment_Code.Value, True)
                Else
                    UpdatePaymentType(GGlobal.SOperation.PaymentTypeCode.Value, True)
                End If

            Else
                UpdatePaymentType(GGlobal.SOperation.PaymentTypeCode.Value, True)
            End If


            ' Amounts are prefilled only when a last operation exists and is not a payment or
            ' repayment.
            If bFound Then

                ' there will no amounts for payments if the last transaction is a payment.
                If SOperationNext.OperationType <> EOPayment AndAlso SOperationNext.OperationType <> EORePayment Then
                    If IsOrderEntry() Then
                        'Edtp361 : bon caisse

                        ' calculate the number of unreleased vouchers
                        If Not MyContractCustomer.CashDeskPayment.Value AndAlso Not String.IsNullOrEmpty(MyContractCustomer.PaymentGroup_Code.Value) AndAlso MyCurrencyRate <> 0 Then
                            'Edtp361

                            Call GSaleGSLGlobal_definst.GSL.CalculateTermVoucher(MyTicketGroup, GGlobal.SOperation.TransactionCode, GDataGDGlobal_definst.GD.MainCurrency, MyPaymentCurrency, DueLine, ReleasedLine)

                            ' There are remaining vouchers.
                            If ReleasedLine > 0 Then
                                ' Str puts a leading space before positive numbers, and Trim
                                ' removes it. A positive count goes to the payment field and a
                                ' negative one to the repayment field: ReleasedLine -3, for
                                ' example, puts "3" in mskAmountRePay.
                                mskAmountPay.Text = Trim(Str(ReleasedLine))
                            ElseIf ReleasedLine < 0 Then
                                mskAmountRePay.Text = Trim(Str(System.Math.Abs(ReleasedLine)))
                            End If
                        Else
                            ' calculate the number of unreleased vouchers
                            ' module bon caisse
                            GSaleGSLGlobal_definst.GSL.CalculateVoucher((GGlobal.SOperation.TransactionCode), GDataGDGlobal_definst.GD.MainCurrency, MyPaymentCurrency, DueLine, ReleasedLine)

                            ' There are remaining vouchers.
                            If ReleasedLine > 0 Then
                                mskAmountPay.Text = Trim(Str(ReleasedLine))
                            ElseIf ReleasedLine < 0 Then
                                mskAmountRePay.Text = Trim(Str(System.Math.Abs(ReleasedLine)))
                            End If
                        End If
                    Else
                        ' There are remaining amount for payment, affect it to the data.

                        ' calculate the number of unreleased vouchers
                        If Not MyContractCustomer.CashDeskPayment.Value AndAlso Not String.IsNullOrEmpty(MyContractCustomer.PaymentGroup_Code.Value) AndAlso MyCurrencyRate <> 0 Then
                            'Edtp361
                            Call GSaleGSLGlobal_definst.GSL.CalculateTermAmount(MyTicketGroup, GGlobal.SOperation.TransactionCode, GDataGDGlobal_definst.GD.MainCurrency, MyPaymentCurrency, DueAmount, ReleasedAmount)

                            If ReleasedAmount > 0 Then
                                mskAmountPay.Text = Trim(Str(ReleasedAmount))
                            ElseIf ReleasedAmount < 0 Then
                                ' A negative released amount changes the operation type to
                                ' repayment directly, without calling UpdateOperationType, and
                                ' fills the repayment field with its absolute value.
                                GGlobal.SOperation.OperationType = EORePayment
                                mskAmountRePay.Text = Trim(Str(System.Math.Abs(ReleasedAmount)))
                            End If
                        End If
                    End If
                End If

            End If


            ' This code launch automatic amount payment for term customer.and to credit customer
            ' the SD iss called only if new selected transaction is not payment without former payment.
            If Not MyContractCustomer.CashDeskPayment.Value AndAlso SOperationNext.OperationType <> EOPayment AndAlso SOperationNext.OperationType <> EORePayment AndAlso SOperationNext.OperationType <> EOBill AndAlso MyCurrencyRate <> 0 Then
                ' click amount payment.
                cmdAdd.PerformClick()
            End If

        Else
            UpdatePaymentType(GGlobal.SOperation.PaymentTypeCode.Value, True)
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the payment and repayment combos and their keyboard tape shortcuts. Old tape
    ''' entries are removed first, because they are matched by the codes still in the combo. The
    ''' combos are cleared next, and a currency count decides whether currency-selecting types are
    ''' listed. An order-specific query is tried before the general payment type query.
    ''' </summary>
    Public Sub LoadPaymentType()

        Dim SOUP As String
        Dim MyPaymentType As GData.GPaymentType = New GPaymentType 'Edtp361
        Dim bOK As Boolean
        Dim iCount As Short
        Dim SDMPaymentString As String
        Dim iCode As Short
        Dim MyTapeLine As GTape

        Dim bOFOK As Boolean
        Dim iNumRecordOF As Integer
        Dim iNumRecord As Integer
        Dim rsCurrency As GBasic.GMDBResultSet
        Dim rsOF As GBasic.GMDBResultSet

        bOK = True
        ' Version 125
        ' link with emv server, we have to remove all payments type
        For iCount = 0 To cboPaymentTypeCode.Items.Count - 1
            For iCode = 1 To GGlobal.MTape.Tapes.Count
                MyTapeLine = GGlobal.MTape.Tapes.Item(iCode)
                If MyTapeLine.Typ = GTape.ETape.ETPayment Then
                    If MyTapeLine.Allocation = VB6.GetItemString(cboPaymentTypeCode, iCount) Then
                        GGlobal.MTape.Tapes.Remove(iCode)
                        Exit For
                    End If
                End If
            Next
        Next
        ' end of emv server version

        ' remove any item in combo box payment type
        While cboPaymentTypeCode.Items.Count
            ' update payment type
            cboPaymentTypeCode.Items.RemoveAt(0)
            cboPaymentType.Items.RemoveAt(0)
        End While

        While cboRePaymentTypeCode.Items.Count
            ' update payment type
            cboRePaymentTypeCode.Items.RemoveAt(0)
            cboRePaymentType.Items.RemoveAt(0)
        End While

        ' This counts currencies other than the main one, and also other than the euro when the
        ' main currency is of euro type. Only the count iNumRecord is kept, and the recordset is
        ' closed right away.
        SDMPaymentString = "SELECT Code FROM TCurrency WHERE Code" & GDataGDGlobal_definst.GD.MainCurrency.Code.VBtoSQLDiff
        If GDataGDGlobal_definst.GD.MainCurrency.CurrencyType = GData.GDeclaration.ECurrencyType.EuroCurrencyType Then
            SDMPaymentString = SDMPaymentString & " AND Code" & GDataGDGlobal_definst.GD.EuroCurrency.Code.VBtoSQLDiff
        End If

        ' currency looking for data
        rsCurrency = Nothing
        bOK = GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SDMPaymentString, rsCurrency, iNumRecord)
        If Not rsCurrency Is Nothing Then
            rsCurrency.Close()
        End If

        ' is operation permitted by order ?
        rsOF = Nothing
        ' The order module may supply its own query. It is used only if it runs and returns
        ' exactly one record. On that path bOK still holds the currency query result, and that
        ' result gates the fill loop.
        bOFOK = GGlobal.SMOrder.MakeQueryPaymentType(SDMPaymentString)
        If bOFOK Then
            bOFOK = GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SDMPaymentString, rsOF, iNumRecordOF)
            bOFOK = bOFOK And (iNumRecordOF = 1)
        End If

        If Not bOFOK Then
            ' payment type looking for data
            Dim SBSale As GBasic.GBBoolean = New GBBoolean 'Edtp361
            SBSale.Value = True
            ' The fallback lists sale payment types in DisplayOrder. When the operation has no
            ' contract customer, a condition built from the term payment code is added on Code.
            SDMPaymentString = "SELECT Code, Label, Tape, SelectCurrency FROM PaymentType"
            SDMPaymentString = SDMPaymentString & " WHERE Sale=" & SBSale.VBtoSQL(GDataGDGlobal_definst.GD.BaseType)

            If GGlobal.SOperation.ContractCustomerCode.Value = "" Then
                SDMPaymentString = SDMPaymentString & " AND Code" & GDataGDGlobal_definst.GD.GDConfig.TermPayment_Code.VBtoSQLDiff
            End If

            SDMPaymentString = SDMPaymentString & " ORDER BY DisplayOrder"
            If Not rsOF Is Nothing Then
                rsOF.Close()
            End If
            bOK = GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SDMPaymentString, rsOF, iNumRecordOF)
        End If

        If bOK Then
            iCount = 0
            Do Until rsOF.EOF
                MyPaymentType.Code.SQLToVB(rsOF.rdoColumns("Code").Value)
                MyPaymentType.Label.SQLToVB(rsOF.rdoColumns("Label").Value)
                MyPaymentType.Tape = rsOF.rdoColumns("Tape").Value
                MyPaymentType.SelectCurrency.Value = rsOF.rdoColumns("SelectCurrency").Value
                ' A type that selects a currency is listed only when another currency exists. With
                ' only the main currency in TCurrency, iNumRecord is 0 and such types are skipped.
                If (Not MyPaymentType.SelectCurrency.Value) Or ((iNumRecord) <> 0) Then

                    ' Each display line is the label padded to 25, followed by the shortcut
                    ' character formatted to 11.
                    SOUP = GBasicGBGlobal_definst.GB.Tabul(MyPaymentType.Label.Value, 25)

                    SOUP = SOUP & TabulTape(Chr(MyPaymentType.Tape), 11)

                    ' All four combos insert at the same iCount, so index i means the same payment
                    ' type in each. iCount advances only for rows actually added.
                    cboPaymentType.Items.Insert(iCount, SOUP)
                    cboPaymentTypeCode.Items.Insert(iCount, MyPaymentType.Code.Value)
                    cboRePaymentType.Items.Insert(iCount, SOUP)
                    cboRePaymentTypeCode.Items.Insert(iCount, MyPaymentType.Code.Value)


                    MyTapeLine = New GTape
                    'add tape array
                    MyTapeLine.Typ = GTape.ETape.ETPayment
                    MyTapeLine.Allocation = MyPaymentType.Code.Value
                    ' Code is the uppercase character code and Mask records the case. For example,
                    ' 'c' gives Code 67 and Mask 0, 'C' gives 67 and 1, and a digit gives Mask 1.
                    If Chr(MyPaymentType.Tape) = UCase(Chr(MyPaymentType.Tape)) Then MyTapeLine.Mask = 1 Else MyTapeLine.Mask = 0
                    MyTapeLine.Code = Asc(UCase(Chr(MyPaymentType.Tape)))
                    MyTapeLine.TEnabled = True

                    ' A Tape value of 0 gives Code 0, so that payment type is listed in the combos
                    ' but gets no tape entry.
                    If MyTapeLine.Code Then

                        ' Code plus Mask is the collection key, so of two payment types with the
                        ' same shortcut and case only the first gets a tape entry.
                        If Not GBasicGBGlobal_definst.GB.ExistColItem(GGlobal.MTape.Tapes, Trim(Str(MyTapeLine.Code)) & Trim(Str(MyTapeLine.Mask))) Then
                            GGlobal.MTape.Tapes.Add(MyTapeLine, Trim(Str(MyTapeLine.Code)) & Trim(Str(MyTapeLine.Mask)), Nothing, Nothing)
                        End If
                    End If

                    iCount = iCount + 1
                End If
                rsOF.MoveNext()
            Loop
            ' The recordset is closed only on the successful path, after the last row.
            rsOF.Close()
        End If
    End Sub

End Class
