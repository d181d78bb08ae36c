' Handles the money side of the sale form. It picks the payment type and its currency, and
' recomputes the totals shown in the main, payment and second currencies. It also maps operations
' to colours, applies cashier rights to menus and controls, turns tape key presses into ticket or
' price group choices, and rebuilds the cash-state record of the current transaction.
' GGlobal.SOperation, MyPaymentType, MyPaymentCurrency, TotalAmount and CurrencyTotalAmount are
' shared between these methods. UpdatePaymentType must fill MyPaymentType and MyPaymentCurrency
' before it calls UpdateAmount, because UpdateAmount converts into that currency and passes on the
' type's Cash flag.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports GSale.GSaleMessages
Imports GData.GDataMessages
Imports GBasic.GBasicMessages
Imports GBasic.GBasicException
Imports GUI.GGUI
Imports GUI.GUIMessages
Imports GUI.Choices
Imports GApplication.GApplicationMessages
Imports GCard370.GCard370Messages
Imports GTicketObject
Imports GWGCardSystem.GWGCardSystemMessages

Partial Friend Class frmSale

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the operation's payment type from NewValue, settles the currency that goes with it,
    ''' recomputes the amounts and fills the pay or repay amount box. NewValue is ByRef, so a code
    ''' chosen here as a default flows back to the caller. When Refresh_Renamed is True the combos
    ''' are moved to the code even if it is unchanged. When it is False and the code is unchanged,
    ''' the method leaves at once and skips all the currency work.
    ''' </summary>
    Private Sub UpdatePaymentType(ByRef NewValue As String, ByRef Refresh_Renamed As Boolean)

        Dim MyRS As GBasic.GMDBResultSet
        Dim Rs As GBasic.GMDBResultSet
        Dim i As Short
        Dim SQL As String
        Dim Count As Integer

        ' An empty code gets a default. If a payment or refund offers exactly one payment type,
        ' that single entry is used; otherwise the configured cash payment code is used.
        If NewValue = "" Then
            If (GGlobal.SOperation.OperationType = GSale.GDeclaration.EOperation.DParing And cboPaymentTypeCode.Items.Count = 1) Then
                NewValue = Compatibility.VB6.GetItemString(cboPaymentTypeCode, 0)
            Else
                If (GGlobal.SOperation.OperationType = GSale.GDeclaration.EOperation.DRefund And cboRePaymentType.Items.Count = 1) Then
                    NewValue = Compatibility.VB6.GetItemString(cboRePaymentTypeCode, 0)
                Else
                    NewValue = GDataGDGlobal_definst.GD.GDConfig.CashPayment_Code.Value
                End If
            End If
        End If

        If Refresh_Renamed Then
            If GGlobal.SOperation.OperationType = GSale.GDeclaration.EOperation.DParing Then
                ' The code combo and the name combo share indexes, so the visible name is selected
                ' by copying the code combo's index. If no entry matches, neither selection
                ' changes but the code is still stored below.
                For i = 0 To cboPaymentTypeCode.Items.Count - 1
                    If Compatibility.VB6.GetItemString(cboPaymentTypeCode, i) = NewValue Then
                        cboPaymentTypeCode.SelectedIndex = i
                        cboPaymentType.SelectedIndex = cboPaymentTypeCode.SelectedIndex
                        Exit For
                    End If
                Next i
            Else
                For i = 0 To cboRePaymentTypeCode.Items.Count - 1
                    If Compatibility.VB6.GetItemString(cboRePaymentTypeCode, i) = NewValue Then
                        cboRePaymentTypeCode.SelectedIndex = i
                        cboRePaymentType.SelectedIndex = cboRePaymentTypeCode.SelectedIndex
                        Exit For
                    End If
                Next i
            End If
        Else
            If GGlobal.SOperation.PaymentTypeCode.Value = NewValue Then
                Exit Sub
            End If
        End If

        ' The code is stored before the lookup because FindPaymentType reads it from SOperation
        ' and fills MyPaymentType, whose flags drive the branches below and the Cash flag used by
        ' UpdateAmount.
        GGlobal.SOperation.PaymentTypeCode.Value = NewValue
        GDataGDGlobal_definst.GD.FindPaymentType(GGlobal.SOperation.PaymentTypeCode, MyPaymentType)
        ' Only a type that is not tied to the principal currency may use another currency.
        ' Otherwise the currency is forced to the main one and the currency frame is hidden.
        If Not MyPaymentType.PrincipalCurrency.Value Then
            If OKSelectCurrency Then
                ' When the type lets the cashier choose, an operation still in the main currency
                ' first moves to the type's default currency, if one is set.
                If MyPaymentType.SelectCurrency.Value Then
                    If GGlobal.SOperation.CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value Then
                        If MyPaymentType.DefaultCurrency.Value <> "" Then
                            GGlobal.SOperation.CurrencyCode.Value = MyPaymentType.DefaultCurrency.Value
                        End If
                    End If

                    ' Counts the currencies other than the main one, and also other than the euro
                    ' when the main currency is paired with the euro. More than one opens the
                    ' currency dialog, exactly one is taken without asking, and zero leaves the
                    ' current code as it is.
                    SQL = " SELECT COUNT(*) AS CountCurrency" & " FROM TCurrency WHERE Code" & GDataGDGlobal_definst.GD.MainCurrency.Code.VBtoSQLDiff
                    If GDataGDGlobal_definst.GD.MainCurrency.CurrencyType = GData.GDeclaration.ECurrencyType.ECTWithEuro Then
                        SQL = SQL & " AND Code" & GDataGDGlobal_definst.GD.EuroCurrency.Code.VBtoSQLDiff
                    End If

                    MyRS = Nothing
                    If GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQL, MyRS, Count) Then
                        ' Count is reused here: the row count returned by the query is replaced by
                        ' the COUNT(*) value.
                        Count = MyRS.rdoColumns("CountCurrency").Value
                        MyRS.Close()
                        If Count > 1 Then
                            Dim F As New frmCurrency
                            F.ShowDialog()
                            Me.Refresh()
                        ElseIf Count = 1 Then
                            SQL = " SELECT Code" & " FROM TCurrency WHERE Code" & GDataGDGlobal_definst.GD.MainCurrency.Code.VBtoSQLDiff
                            If GDataGDGlobal_definst.GD.MainCurrency.CurrencyType = GData.GDeclaration.ECurrencyType.ECTWithEuro Then
                                SQL = SQL & " AND Code" & GDataGDGlobal_definst.GD.EuroCurrency.Code.VBtoSQLDiff
                            End If
                            Rs = Nothing
                            If GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQL, Rs, Count) Then
                                GGlobal.SOperation.CurrencyCode.SQLToVB(Rs.rdoColumns("Code").Value)
                            End If
                            If Not Rs Is Nothing Then
                                Rs.Close()
                            End If
                        End If
                    End If
                Else
                    ' If the type offers no choice, its default currency is used when one is set,
                    ' otherwise the main currency.
                    If MyPaymentType.DefaultCurrency.Value <> "" Then
                        GGlobal.SOperation.CurrencyCode.Value = MyPaymentType.DefaultCurrency.Value
                    Else
                        GGlobal.SOperation.CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
                    End If
                End If
            End If
            If GGlobal.SOperation.OperationType = GSale.GDeclaration.EOperation.DParing Then
                fraPayCurrency.Visible = True
            Else
                If GGlobal.SOperation.OperationType = GSale.GDeclaration.EOperation.DRefund Then
                    fraRepayCurrency.Visible = True
                End If
            End If

        Else
            GGlobal.SOperation.CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value

            If GGlobal.SOperation.OperationType = GSale.GDeclaration.EOperation.DParing Then
                fraPayCurrency.Visible = False
            Else
                If GGlobal.SOperation.OperationType = GSale.GDeclaration.EOperation.DRefund Then
                    fraRepayCurrency.Visible = False
                End If
            End If
        End If

        ' MyPaymentCurrency must be refreshed here, before UpdateAmount converts into it and
        ' formats with it.
        GDataGDGlobal_definst.GD.FindCurrency(GGlobal.SOperation.CurrencyCode, MyPaymentCurrency)

        UpdateAmount()

        ' The amount box takes the payment currency's format and the total in that currency. The
        ' refund side shows the absolute value, because refund totals can be negative. Str puts a
        ' leading space before non-negative numbers, hence Trim.
        If GGlobal.SOperation.OperationType = GSale.GDeclaration.EOperation.DParing Then
            mskAmountPay.ViewFormat = MyPaymentCurrency.GetFormatCurr(True)
            mskAmountPay.Text = Trim(Str(CurrencyTotalAmount))
            GUIGUIGlobal_definst.GU.SetFocus(mskAmountPay)
        Else
            mskAmountRePay.ViewFormat = MyPaymentCurrency.GetFormatCurr(True)
            mskAmountRePay.Text = Trim(Str(System.Math.Abs(CurrencyTotalAmount)))
            GUIGUIGlobal_definst.GU.SetFocus(mskAmountRePay)
        End If

    End Sub

    ''' <summary>
    ''' Recomputes the transaction total in the main currency and derives the payment-currency and
    ''' second-currency amounts. It then refreshes the labels and the customer display. It reads
    ''' MyPaymentCurrency and MyPaymentType, and writes TotalAmount and CurrencyTotalAmount for
    ''' UpdatePaymentType to use.
    ''' </summary>
    Private Sub UpdateAmount()

        Dim AmountEur As Double
        Dim OKSeconCurrency As Boolean

        ' CalculateAmount fills TotalAmount in the main currency, AmountEur for the second
        ' currency and OKSeconCurrency, which says whether the second currency applies.
        ' UpdateSOperationTransaction makes the same call with True as the last argument.
        GSaleGSLGlobal_definst.GSL.CalculateAmount((GGlobal.SOperation.TransactionCode), _
                                                   GDataGDGlobal_definst.GD.MainCurrency, GDataGDGlobal_definst.GD.SecondCurrency, _
                                                   TotalAmount, AmountEur, OKSeconCurrency, False)

        ' For a foreign payment currency the main total is converted first, then passed through
        ' CalculateBusinessPaymentAmount with the Cash flag. The foreign-currency label is set
        ' only for payment or refund operations.
        If GGlobal.SOperation.CurrencyCode.Value <> GDataGDGlobal_definst.GD.MainCurrency.Code.Value Then
            GDataGDGlobal_definst.GD.MainCurrency.Convert(TotalAmount, MyPaymentCurrency, CurrencyTotalAmount)
            CurrencyTotalAmount = CalculateBusinessPaymentAmount(MyPaymentCurrency, CurrencyTotalAmount, MyPaymentType.Cash.Value)
            If GGlobal.SOperation.OperationType = GSale.GDeclaration.EOperation.DParing Then
                lblPayCurrency.Text = MyPaymentCurrency.FormatCurr(System.Math.Abs(CurrencyTotalAmount))
            ElseIf GGlobal.SOperation.OperationType = GSale.GDeclaration.EOperation.DRefund Then
                lblRepayCurrency.Text = MyPaymentCurrency.FormatCurr(System.Math.Abs(CurrencyTotalAmount))
            End If
        Else
            CurrencyTotalAmount = CalculateBusinessPaymentAmount(MyPaymentCurrency, TotalAmount, MyPaymentType.Cash.Value)
        End If

        ' The sign only picks the caption: zero or more uses message 8 and a negative total uses
        ' message 9. The labels always show absolute values, so a TotalAmount of -12.5 shows
        ' message 9 with 12.5 formatted.
        If TotalAmount >= 0 Then
            fraPayed.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDSale, 8)
        Else
            fraPayed.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDSale, 9)
        End If

        lblTotalAmount.Text = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr((System.Math.Abs(TotalAmount)))

        If OKSeconCurrency Then
            Dim AmountSecondCurrency As Double
            AmountSecondCurrency = CalculateBusinessPaymentAmount(GDataGDGlobal_definst.GD.SecondCurrency, AmountEur, MyPaymentType.Cash.Value)
            lblTotalAmountEUR.Text = GDataGDGlobal_definst.GD.SecondCurrency.FormatCurr((System.Math.Abs(AmountSecondCurrency)))
            lblTotalAmountEUR.Visible = True
        Else
            lblTotalAmountEUR.Visible = False
        End If

        ' With Option Strict Off a non-zero Double converts to True. So the customer display shows
        ' the caption and total only for a non-zero total in one of the listed operations; every
        ' other case clears it.
        If System.Math.Abs(TotalAmount) Then
            Select Case GGlobal.SOperation.OperationType
                Case GSale.GDeclaration.EOperation.DBooking, GSale.GDeclaration.EOperation.DParing, GSale.GDeclaration.EOperation.DRefund, GSale.GDeclaration.EOperation.DCancel, GSale.GDeclaration.EOperation.DBookingLinkTicket, GSale.GDeclaration.EOperation.DCancelLinkTicket
                    GGlobal.SMDisplay.Display(fraPayed.Text, lblTotalAmount.Text)
                    Exit Sub
                Case Else
                    GGlobal.SMDisplay.Clear()
            End Select
        Else
            GGlobal.SMDisplay.Clear()
        End If

    End Sub


    ''' <summary>
    ''' Maps an operation type to its background colour. Payment and refund share one colour, DNone
    ''' gets the system control colour, and any type not listed falls back to black.
    ''' </summary>
    Public Function GetBackColorOperationType(ByVal OperationType As GSale.GDeclaration.EOperation) As System.Drawing.Color

        GetBackColorOperationType = System.Drawing.Color.Black

        Select Case OperationType
            Case GSale.GDeclaration.EOperation.DBooking
                GetBackColorOperationType = MeSale
            Case GSale.GDeclaration.EOperation.DBookingLinkTicket
                GetBackColorOperationType = MeLinkTicket
            Case GSale.GDeclaration.EOperation.DParing, GSale.GDeclaration.EOperation.DRefund
                GetBackColorOperationType = MePayment
            Case GSale.GDeclaration.EOperation.DCancel
                GetBackColorOperationType = MeCancel
            Case GSale.GDeclaration.EOperation.DCancelLinkTicket
                GetBackColorOperationType = MeCancelLinkTicket
            Case GSale.GDeclaration.EOperation.DAdjustment
                GetBackColorOperationType = MeTransaction
            Case GSale.GDeclaration.EOperation.DVoucher
                GetBackColorOperationType = MeVoucher
            Case GSale.GDeclaration.EOperation.DVoucherLinkTicket
                GetBackColorOperationType = MeVoucherLinkTicket
            Case GSale.GDeclaration.EOperation.DCancelVoucher
                GetBackColorOperationType = MeVoucherCancel
            Case GSale.GDeclaration.EOperation.DCancelVoucherLinkTicket
                GetBackColorOperationType = MeVoucherCancelLinkTicket
            Case GSale.GDeclaration.EOperation.DNone
                GetBackColorOperationType = System.Drawing.SystemColors.Control
        End Select
    End Function

    ''' <summary>
    ''' Returns True only when the AuFilDeLEau setting is on, the mode is not adjustment and no
    ''' order is being entered. Adjustment mode returns at once, without checking the order entry.
    ''' </summary>
    Public Function OKAuFilDeLeau() As Boolean

        OKAuFilDeLeau = True
        If GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj Then
            OKAuFilDeLeau = False
            Exit Function
        End If

        If IsOrderEntry() Then
            OKAuFilDeLeau = False
        End If

        If Not GGlobal.SConfig.AuFilDeLEau Then
            OKAuFilDeLeau = False
        End If

    End Function

    ''' <summary>
    ''' Rebuilds the cash-state record of the current transaction and saves it. It loads the
    ''' transaction's first operation, regenerates its label from the contract customer, client and
    ''' order, recomputes the amount, copies the customer, voucher and order fields, and saves.
    ''' RefreshGrid then redraws the grid.
    ''' </summary>
    Public Sub UpdateSOperationTransaction(ByRef RefreshGrid As Boolean)

        Dim SCashState As GSale.GSOperation
        Dim Client As GSClient
        Dim OKEuro As Boolean
        Dim Amount, AmountEur As Double

        SCashState = New GSale.GSOperation
        Client = New GSClient
        ' The search is closed right after the first match, so only the first operation of the
        ' transaction is rebuilt.
        GSaleGSLGlobal_definst.GSL.SCashState.FindFirstSOperationFromTransaction((GGlobal.SOperation.TransactionCode), False, SCashState)
        GSaleGSLGlobal_definst.GSL.EndFindSOperationFromTransaction()

        ' With a contract customer, all three lookups run and the customer is passed to the label.
        ' Without one, VB's Or evaluates both GetClient calls, and the order is looked up only if
        ' either returns True. Otherwise the label gets only the voucher.
        If GGlobal.SOperation.ContractCustomerCode.Value <> "" Then
            GGlobal.SMClient.GetClient(Client)
            GGlobal.SMRental.GetClient(Client)
            GGlobal.SMOrder.GetOrder(Client)
            SCashState.MakeTransactionLabel(GGlobal.SConfig.Folder, GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj, MyContractCustomer, (GGlobal.SOperation.Voucher), (Client.ClientCode), (Client.Name), (Client.CardNumber), (Client.OrderCode))
        Else
            If (GGlobal.SMClient.GetClient(Client) Or GGlobal.SMRental.GetClient(Client)) Then
                GGlobal.SMOrder.GetOrder(Client)
                SCashState.MakeTransactionLabel(GGlobal.SConfig.Folder, GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj, Nothing, (GGlobal.SOperation.Voucher), (Client.ClientCode), (Client.Name), (Client.CardNumber), (Client.OrderCode))
            Else
                SCashState.MakeTransactionLabel(GGlobal.SConfig.Folder, GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj, Nothing, GGlobal.SOperation.Voucher, Nothing, Nothing, Nothing, Nothing)
            End If
        End If

        GSaleGSLGlobal_definst.GSL.CalculateAmount((SCashState.TransactionCode), _
                                                   GDataGDGlobal_definst.GD.MainCurrency, GDataGDGlobal_definst.GD.SecondCurrency, _
                                                    Amount, AmountEur, OKEuro, True)


        ' A zero total leaves the amount label empty instead of a formatted zero.
        SCashState.Amount.Value = Amount
        If Amount <> 0 Then
            SCashState.Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(Amount)
        Else
            SCashState.Amountlabel.Value = ""
        End If

        SCashState.ContractCustomerCode.Value = GGlobal.SOperation.ContractCustomerCode.Value
        SCashState.Voucher.Value = GGlobal.SOperation.Voucher.Value

        SCashState.OrderCompanyCode.Value = GGlobal.SOperation.OrderCompanyCode.Value
        SCashState.OrderCode.Value = GGlobal.SOperation.OrderCode.Value

        ' The client fields are always overwritten, so a client carried by the loaded operation is
        ' cleared when no client code was found now.
        If Client.ClientCode.Value <> "" Then
            SCashState.ClientCompanyCode.Value = Client.CompanyCode.Value
            SCashState.ClientCode.Value = Client.ClientCode.Value
        Else
            SCashState.ClientCompanyCode.Value = ""
            SCashState.ClientCode.Value = ""
        End If

        SCashState.Update(True)

        If RefreshGrid Then
            UpdateGrid(True)
        End If

    End Sub

    ''' <summary>
    ''' Asks for confirmation when the quantity is above the configured ticket quantity. For
    ''' example, with a limit of 20, a quantity of 25 asks and a quantity of 20 does not. Only a No
    ''' answer returns False, and it also puts the focus back on the quantity box.
    ''' </summary>
    Private Function ConfirmQuantity() As Boolean

        Dim Rep As Short
        Rep = GUI.GDeclaration.EAction.eYes
        If GGlobal.SOperation.Quantity > GGlobal.SConfig.TicketQuantity Then
            Rep = GUI.GMessageBox.Question(GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDSale, 12), GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDSale, 13))
            If Rep = GUI.GDeclaration.EAction.eNo Then
                GUIGUIGlobal_definst.GU.SetFocus(mskQuantity)
            End If
        End If

        Return (Rep <> GUI.GDeclaration.EAction.eNo)

    End Function

    ''' <summary>
    ''' PLT.Value of -1 hides the supplement labels and leaves the supplement out of the total. For
    ''' example, quantity 3 at price 10 with PLT 2 gives 3 × 12 = 36, and with PLT -1 gives 30. The
    ''' unformatted label keeps the raw number next to the formatted one.
    ''' </summary>
    Private Sub UpdateSaleAmount()

        Dim AmountSold As Double

        If PLT.Value <> -1 Then
            lblLinkTicket.Text = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(GGlobal.SOperation.TicketPrice.Value + PLT.Value)
            lblSupp.Visible = True
            lblLinkTicket.Visible = True
        Else
            lblSupp.Visible = False
            lblLinkTicket.Visible = False
        End If

        If PLT.Value <> -1 Then
            AmountSold = (GGlobal.SOperation.Quantity * (GGlobal.SOperation.TicketPrice.Value + PLT.Value))
        Else
            AmountSold = (GGlobal.SOperation.Quantity * GGlobal.SOperation.TicketPrice.Value)
        End If
        lblTAmountNoFormat.Text = Trim(Str(AmountSold))
        lblTAmount.Text = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(AmountSold)

    End Sub

    ''' <summary>
    ''' Applies the cashier's rights. Each denied right disables or hides its menu or control, and
    ''' granted rights leave controls as they are, except the deposit box, which is set both ways.
    ''' It then sets up the feature managers and decides which buttons and menus are visible.
    ''' </summary>
    Private Sub AllowServices()

        Dim Value As Boolean
        'Configuration of CashDesk
        If Not GGlobal.UI.Cashier.Allow("SSSaleConfiguration") Then
            mnuCashDeskConfig.Enabled = False
        End If

        'Auto print
        If Not GGlobal.UI.Cashier.Allow("SSAutoPrint") Then
            mnuAutoPrint.Visible = False
        End If

        'Edition
        If Not GGlobal.UI.Cashier.Allow("SSReport") Then
            mnuReport.Enabled = False
        End If

        'Edition State saling
        If Not GGlobal.UI.Cashier.Allow("SSRCashState") Then
            mnuReportPosition.Enabled = False
        End If

        'Edition Ventes
        If Not GGlobal.UI.Cashier.Allow("SSRSaleBook") Then
            mnuReportSaleBook.Enabled = False
        End If

        If Not GGlobal.UI.Cashier.Allow("SSRTermBook") Then
            mnuReportTermBook.Enabled = False
        End If

        'Edition Annulations
        If Not GGlobal.UI.Cashier.Allow("SSRCancelBook") Then
            mnuReportCancelBook.Enabled = False
        End If

        'Edition journal des free
        If Not GGlobal.UI.Cashier.Allow("SSRFreeBook") Then
            mnuReportFreeBook.Enabled = False
        End If

        'Edition list of Parings
        If Not GGlobal.UI.Cashier.Allow("SSRPaymentList") Then
            mnuReportListPayment.Enabled = False
        End If

        'Edition list of Terms
        If Not GGlobal.UI.Cashier.Allow("SSRTermList") Then
            mnuReportListTerm.Enabled = False
        End If

        'Edition historic operations
        If Not GGlobal.UI.Cashier.Allow("SSRHistoryBook") Then
            mnuReportHistoryBook.Enabled = False
        End If

        'Edition Balance
        If Not GGlobal.UI.Cashier.Allow("SSRBalance") Then
            mnuReportBalance.Enabled = False
        End If

        'Sell to other company
        If Not GGlobal.UI.Cashier.Allow("SSSaleToOtherCompany") Then
            GComboCompany.GEnabled = False
        End If

        'Sell to othe contract customers
        If Not GGlobal.UI.Cashier.Allow("SSSaleToContractCustomer") Then
            GComboContractCustomer.GEnabled = False
        End If

        'Price group
        If Not GGlobal.UI.Cashier.Allow("SSPriceGroup") Then
            GComboPriceGroup.GEnabled = False
            GGlobal.MTape.SetEnabled(GTape.ETape.ETPriceGroup, "", False)
        End If

        'Start and end validity dates
        If Not GGlobal.UI.Cashier.Allow("SSValidityDate") Then
            CType(mskStartValidityDate, System.Windows.Forms.Control).Enabled = False
        End If

        'DuplicateOnDemand
        If Not GGlobal.UI.Cashier.Allow("SSDuplicateOnDemand") Then
            mnuDuplicate.Enabled = False
        End If

        'Block and unblock keycard
        If Not GGlobal.UI.Cashier.Allow("SSBlockUnblock") Then
            mnuBlockKeycard.Enabled = False
        End If

        'Sale to other domain
        UpdateDomainSaleOperation()

        'Is stock management allowed?
        GGlobal.SMStock.AllowStock()
        GGlobal.SMClient.AllowClient()
        GGlobal.SMRental.AllowRental()
        GGlobal.SMMagCard.AllowMagCard()
        GGlobal.SMTemposki.AllowTemposki()
        GGlobal.SMClient.AllowLoyaltyCard()

        InitServerManagers()

        cmdFidelity.Visible = (GGlobal.SMClient.IsClientAllowed Or GGlobal.SMRental.IsRentalAllowed)
        cmdFamily.Visible = GGlobal.SMClient.IsFamilyAllowed
        cmdMagneticCard.Visible = GGlobal.SMMagCard.IsMagCardAllowed
        cmdTempoSki.Visible = GGlobal.SMTemposki.IsTemposkiAllowed

        ' The loyalty card is set up only when loyalty is allowed and rental is not.
        If GGlobal.SMClient.IsLoyaltyCardAllowed And Not GGlobal.SMRental.IsRentalAllowed Then
            GGlobal.SMClient.InitLoyaltyCard()
        End If

        ' The stock supply menus need a geographic cash-desk model and at least one paper kept in
        ' cash-desk stock (TestAppro). A missing SGDStock right then disables them again, along
        ' with the other stock menus.
        If GGlobal.UI.CashDeskModel.Geographic.Value Then
            Value = TestAppro()
            mnuAppro.Enabled = Value
            mnuReportStockSendCashDesk.Enabled = Value
            mnuReportStockSendCashState.Enabled = Value
        Else
            mnuAppro.Enabled = False
            mnuReportStockSendCashDesk.Enabled = False
            mnuReportStockSendCashState.Enabled = False
        End If

        If Not GGlobal.UI.Cashier.Allow("SGDStock") Then
            mnuAppro.Enabled = False
            mnuStock.Enabled = False
            mnuReportStockSendCashDesk.Enabled = False
            mnuReportStockSendCashState.Enabled = False
            mnuReportStockPrinted.Enabled = False
        End If

        'Payment deposit
        If Not GGlobal.UI.Cashier.Allow("SSDeposit") Then
            chkDeposit.Enabled = False
            chkDeposit.Visible = False
        Else
            chkDeposit.Enabled = True
            chkDeposit.Visible = True
        End If

        'Support view right
        mnuViewSupport.Enabled = False
        mnuRecycleSupport.Enabled = False
        Dim Printers() As GDevice.GPrinter
        Dim i As Integer
        Printers = GDevice.GPrinter.GetAllPrinters
        For i = 0 To Printers.Length - 1
            If Printers(i).PrinterType.CanReadPermission Then
                mnuViewSupport.Enabled = True
                'Support recycle right
                mnuRecycleSupport.Enabled = GGlobal.UI.Cashier.Allow("SSEraseRecycle")
                Exit For
            End If
        Next i

        'Is Order allowed ?
        If Not GGlobal.SMOrder.AllowOrder Then
            cmdOrder.Visible = False
        Else
            If Not GGlobal.UI.CashDesk.Order.Value Then
                cmdOrder.Visible = False
            End If
        End If

        'Is FreeTime allowed
        GGlobal.SMFreeTime.AllowFreeTime()

        mnuAutoControl.Visible = GGlobal.SMReportControl.AllowReportControl()


    End Sub

    ''' <summary>
    ''' Registers the stock, client and sale server managers. The Servers menu is shown only if at
    ''' least one of them is registered.
    ''' </summary>
    Private Sub InitServerManagers()

        AddServerManager(GGlobal.SMStock.GetServerManager())
        AddServerManager(GGlobal.SMClient.GetServerManager())
        AddServerManager(GSaleGSLGlobal_definst.GSL)
        mnuServers.Visible = GGlobal.ServerManagers.Count > 0
    End Sub

    ''' <summary>
    ''' Nothing and duplicates are skipped, so calling InitServerManagers again does not register a
    ''' manager twice.
    ''' </summary>
    Private Sub AddServerManager(ByVal rm As GBasic.IServerManager)
        If Not (rm Is Nothing) AndAlso Not GGlobal.ServerManagers.Contains(rm) Then GGlobal.ServerManagers.Add(rm)
    End Sub

    ''' <summary>
    ''' Returns True only when the query succeeds and finds at least one paper flagged as cash-desk
    ''' stock. The True literal is rendered for the database type through VBtoSQL, and the result
    ''' set is closed whatever the outcome.
    ''' </summary>
    Function TestAppro() As Boolean

        Dim SQL As String
        Dim cmpStock As GBasic.GBBoolean
        Dim Count As Integer
        Dim Found As Boolean
        Dim MyRS As GBasic.GMDBResultSet
        MyRS = Nothing

        cmpStock = New GBasic.GBBoolean
        cmpStock.Value = True

        SQL = "SELECT Code FROM Paper WHERE CashDeskStock = " & cmpStock.VBtoSQL(GDataGDGlobal_definst.GD.BaseType)

        Found = GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQL, MyRS, Count)
        If Not MyRS Is Nothing Then
            MyRS.Close()
        End If

        If Found Then
            If Count > 0 Then
                TestAppro = True
            Else
                TestAppro = False
            End If
        Else
            TestAppro = False
        End If

    End Function

    ''' <summary>
    ''' Has an effect only when the right is granted; without it the combo stays as AllowServices
    ''' left it.
    ''' </summary>
    Public Sub EnabledGComboCompany(ByRef Enabled_Renamed As Boolean)

        If GGlobal.UI.Cashier.Allow("SSSaleToOtherCompany") Then
            GComboCompany.GEnabled = Enabled_Renamed
        End If

    End Sub

    ''' <summary>
    ''' Checks no right. The price group tape key is enabled or disabled together with the combo.
    ''' </summary>
    Public Sub EnabledGComboPriceGroup(ByRef Enabled_Renamed As Boolean)

        GComboPriceGroup.GEnabled = Enabled_Renamed
        GGlobal.MTape.SetEnabled(GTape.ETape.ETPriceGroup, "", Enabled_Renamed)
    End Sub

    ''' <summary>
    ''' Even with the right granted, bLockComboContractCustomer keeps the combo disabled.
    ''' </summary>
    Public Sub EnabledGComboContractCustomer(ByRef Enabled_Renamed As Boolean)

        If GGlobal.UI.Cashier.Allow("SSSaleToContractCustomer") Then
            GComboContractCustomer.GEnabled = Enabled_Renamed And Not bLockComboContractCustomer
        End If

    End Sub

    ''' <summary>
    ''' Handles a tape key. A key for another company switches the company if that combo is enabled;
    ''' if it is not, the key is ignored. Pressing the current ticket again, which is matched as the
    ''' ticket code followed by the usage, moves the quantity one step away from zero, so 3 becomes
    ''' 4 and -3 becomes -4, but only while the absolute quantity is below 9999. Any other ticket
    ''' key selects that ticket, and a key that is not a ticket sets the price group text.
    ''' </summary>
    Private Sub ClickKeyBoard(ByRef Tape As GTape)

        Dim ChangeCompany As Boolean

        If Tape.Section <> GComboCompany.BoundText Then
            If GComboCompany.GEnabled Then
                UpdateTicketCompanyCode(Tape.Section, True)
                ChangeCompany = True
            Else
                Exit Sub
            End If
        End If


        If Tape.Typ = GTape.ETape.ETTicket Then
            If Not ChangeCompany And Tape.Allocation = GGlobal.SOperation.TicketCode.Value & (GGlobal.SOperation.Usage) Then
                If System.Math.Abs(GGlobal.SOperation.Quantity) < 9999 Then
                    If GGlobal.SOperation.Quantity < 0 Then
                        mskQuantity.Text = Trim(Str(GGlobal.SOperation.Quantity - 1))
                    Else
                        mskQuantity.Text = Trim(Str(GGlobal.SOperation.Quantity + 1))
                    End If
                End If
            Else
                UpdateTicketCode(Tape.Allocation, True, True)
            End If
        Else
            GComboPriceGroup.Text = Tape.Allocation
        End If

    End Sub

    ''' <summary>
    ''' While ChooseTicketWithMouse is set, the key is looked up as a tape and the flag is cleared
    ''' whether or not a tape was found. Otherwise the key adds the sale, if the Add button is
    ''' enabled.
    ''' </summary>
    Private Sub cmdClickKeyBoard(ByRef KeyCode As Short, ByRef Shift As Short)

        Dim Tape As GTape

        Tape = New GTape

        If ChooseTicketWithMouse Then
            If GGlobal.MTape.FindTape(KeyCode, Shift, Tape) Then
                ClickKeyBoard(Tape)
            End If
            ChooseTicketWithMouse = False
        Else
            If cmdAdd.Enabled Then
                AddSale(GGlobal.SConfig.ChoiceSupport)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Marks the open cash state as adjusted once. This happens when the transaction is not the
    ''' session's first or IsAdjusted is set, and only if the state is open and not yet adjusted.
    ''' Because the Adjusted bit is checked to be clear first, adding its value is the same as
    ''' setting the bit: an Open-only status becomes Open plus Adjusted.
    ''' </summary>
    Private Sub UpdateCashStateWithAdjustement()


        If (Not (GGlobal.UI.FirstTransactionCode = GGlobal.SOperation.TransactionCode) Or IsAdjusted) AndAlso (Not ((GSaleGSLGlobal_definst.GSL.SCashState.Status And GSale.GDeclaration.ECashStateStatus.ECSAdjusted) = GSale.GDeclaration.ECashStateStatus.ECSAdjusted) And ((GSaleGSLGlobal_definst.GSL.SCashState.Status And GSale.GDeclaration.ECashStateStatus.ECSOpen) = GSale.GDeclaration.ECashStateStatus.ECSOpen)) Then
            GSaleGSLGlobal_definst.GSL.SCashState.Status = GSaleGSLGlobal_definst.GSL.SCashState.Status + GSale.GDeclaration.ECashStateStatus.ECSAdjusted
            GSaleGSLGlobal_definst.GSL.SCashState.Update(True, False)

        End If

    End Sub

    ''' <summary>
    ''' Returns True only when there is a contract customer and that customer requires voucher
    ''' numbers or an order is being entered.
    ''' </summary>
    Private Function OKNumberOfVoucher() As Boolean

        OKNumberOfVoucher = False

        If GGlobal.SOperation.ContractCustomerCode.Value <> "" Then
            If MyContractCustomer.NumberOfVoucher.Value Or IsOrderEntry() Then
                OKNumberOfVoucher = True
            End If
        End If

    End Function

    ''' <summary>
    ''' The focus goes to the voucher box when a voucher is required and still empty, otherwise to
    ''' the quantity box.
    ''' </summary>
    Private Sub SetFocusSale()

        If GGlobal.SOperation.ContractCustomerCode.Value <> "" Then
            If OKNumberOfVoucher() And GGlobal.SOperation.Voucher.Value = "" Then
                GUIGUIGlobal_definst.GU.SetFocus(mskVoucher)
            Else
                GUIGUIGlobal_definst.GU.SetFocus(mskQuantity)
            End If
        Else
            GUIGUIGlobal_definst.GU.SetFocus(mskQuantity)
        End If

    End Sub

End Class
