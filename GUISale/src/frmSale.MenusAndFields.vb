' Handles the sale form's menu commands and the events of its entry fields, turning clicks,
' keystrokes and edits into changes to the shared current operation SOperation and to whether
' cmdAdd is enabled. Most menu handlers open a dialog, a search window or a report. Closing the
' configuration dialog runs a reload sequence that resets the pending operation after a transfer
' evidence, reconfigures, and reloads the tapes, payment types and function-key bindings. Ticket
' codes are filtered per keystroke, then split into a code and a number and passed to
' UpdateTicketCode, while the quantity, amount and price fields write into SOperation and call
' UpdateSaleAmount. UpdateTicketCompanyCode rebinds the contract customer combo and chooses the
' locked contract customer once per form.
Imports GBasic
Imports GData

Partial Friend Class frmSale
    Inherits System.Windows.Forms.Form


    'Derniere client siege fixe lors de la slection d'un client siege impos par un produit

    'Dialog de boucle pour assurer l'initialisation du client siege bloqu

    'Flag indiquant s'il faut quitter l'application

#Region "Menu Events"

#Region "Menu File handles"

    ''' <summary>
    ''' The connection is refreshed only when the connection flag is already set, under a wait
    ''' cursor. The blocked list is shown only if the flag is still true afterwards. In every other
    ''' case the exclamation message is shown.
    ''' </summary>
    Public Sub mnuBlockKeycard_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuBlockKeycard.Click
        If GWGSDC.bIsConnectedToSD370 Then
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' The flag is overwritten with the result of Connect, so a failed reconnect falls
            ' through to the message branch below.
            GWGSDC.bIsConnectedToSD370 = GSDControl.GAccessControl.CurrentAccessControl.Connect(UI.CompanyCode.Value).Value
            Cursor = System.Windows.Forms.Cursors.Default
        End If
        If GWGSDC.bIsConnectedToSD370 Then
            GWGSDC.ShowBlocked(UI.Company.Code.Value)
        Else
            GUI.GMessageBox.Exclamation(MMessage.FindMessage(1, 127), MMessage.FindMessage(1, 128))
        End If
    End Sub

    ''' <summary>
    ''' ShowDialog is modal, so UpdateAfterConfig runs only after the configuration dialog has
    ''' closed and can pick up whatever was changed there.
    ''' </summary>
    Public Sub mnuCashDeskConfig_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCashDeskConfig.Click
        Dim openConfig As New frmConfig
        openConfig.ShowDialog()
        UpdateAfterConfig()
    End Sub

    ''' <summary>
    ''' Reapplies the configuration to the form. Configure runs before the tapes, payment types and
    ''' keyboard are reloaded, and the keyboard is bound last, after MTape.Load has filled the new
    ''' tape collection.
    ''' </summary>
    Private Sub UpdateAfterConfig()
        Dim LastOp As New GSale.GSOperation
        GSL.FindLastOperation(LastOp)

        ' When the last recorded operation was a transfer evidence, the pending operation is reset
        ' to defaults: the default price group, a contract customer, a validity that starts
        ' tomorrow, and operation type "nothing".
        If LastOp.OperationType = GSale.GDeclaration.EOperation.EOTransfertEvidence Then
            UpdatePriceGroupCode(SConfig.DefaultPriceGroup, True)
            ' The locked contract customer takes precedence over the configured default. For
            ' example, if LockedContractCustomer is "", SConfig.DefaultContractCustomer is used.
            UpdateContractCustomerCode(CStr(IIf(LockedContractCustomer <> "", LockedContractCustomer, SConfig.DefaultContractCustomer)), True)
            SOperation.StartValidityDate.Value = CalculateTomorrowDate()
            UpdateOperationType(GSale.GDeclaration.EOperation.EONothing, True)
        End If

        Configure()
        ' The collection is replaced with an empty one before Load, so tapes from the previous
        ' configuration do not stay in it.
        MTape.Tapes = New Collection
        MTape.Load()
        LoadPaymentType()
        ' For a refund or a repay, the payment type already chosen is applied again after
        ' LoadPaymentType has rebuilt the payment list.
        If SOperation.OperationType = GSale.GDeclaration.EOperation.EORefund Or SOperation.OperationType = GSale.GDeclaration.EOperation.EORePay Then
            UpdatePaymentType(SOperation.PaymentTypeCode.Value, True)
        End If

        UpdateSOperationTransaction(True)
        MTape.LoadKeyboard(cmdF, cmdShiftF, cmdCtrlF, cmdAltF)
        chkDeposit.Checked = SConfig.DefaultDeposit
    End Sub


#End Region


#Region "Menu CashDeskControl handles"
    Public Sub mnuCashDeskControl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCashDeskControl.Click
        ' The item is unchecked on every click, so this menu entry never stays checked.
        mnuCashDeskControl.Checked = False
    End Sub

    Public Sub mnuCashDeskExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCashDeskExit.Click
        Close()
    End Sub

    Public Sub mnuCashDeskStop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCashDeskStop.Click
        ' The flag is set before Close, so it already holds when the form's closing code runs.
        StopCashdeskMode = True
        Close()
    End Sub
#End Region

#Region "Menu Tape Evidence handles "
    ''' <summary>
    ''' TapeProcess is selected by a string key. The menus here pass "Invoicing", "Receipt" and
    ''' "Duplicate", and a double-click on the grid passes "Detail".
    ''' </summary>
    Public Sub mnuEvidenceDeliveryForm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEvidenceDeliveryForm.Click
        TapeProcess("Invoicing")
    End Sub

    Public Sub mnuEvidenceReceipt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEvidenceReceipt.Click
        TapeProcess("Receipt")
    End Sub

    Private Sub mnuDuplicate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDuplicate.Click
        TapeProcess("Duplicate")
    End Sub
#End Region

#Region "Menu Help handles"
    Public Sub mnuFollowKeycard_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFollowKeycard.Click
        SMReportControl.ShowReportControl(GWGSDControl.GDeclaration.EReportControlName.EFollowKeycard)
    End Sub

    Public Sub mnuHelpDoc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpDoc.Click
        UI.Help.Display(Me.Handle.ToInt32)
    End Sub
#End Region

#Region "Menu Reports handles"
    Public Sub mnuReportBalance_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReportBalance.Click
        Dim frm As New frmBalance
        frm.ShowDialog()
    End Sub

    Public Sub mnuReportCancelBook_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReportCancelBook.Click

        ' The form is repainted before the report starts, so the area under the closed menu is
        ' redrawn before any long report work. The other report handlers follow the same pattern.
        Me.Refresh()
        ReportSCancelBook(0)
    End Sub

    Private Sub mnuReportFreeBook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReportFreeBook.Click
        Me.Refresh()
        ReportSFreeBook(0, False)
    End Sub

    Private Sub mnuReportFreeBookDetailed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReportFreeBookDetailed.Click
        Me.Refresh()
        ' The detailed menu entry differs from the plain free-book entry only in the True second
        ' argument.
        ReportSFreeBook(0, True)
    End Sub

    Public Sub mnuReportListPayment_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReportListPayment.Click
        Me.Refresh()
        ReportSListPayment(0)
    End Sub

    Public Sub mnuReportListTerm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReportListTerm.Click
        Me.Refresh()
        ReportSListTerm(0)
    End Sub

    Public Sub mnuReportPosition_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReportPosition.Click
        Me.Refresh()
        ReportCashState(0)
    End Sub

    Public Sub mnuReportRecycledKeycard_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReportRecycledKeycard.Click
        Me.Refresh()
        ReportSRecycledKeycard(0)
    End Sub

    Public Sub mnuReportSaleBook_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReportSaleBook.Click
        Me.Refresh()
        ReportSSaleBook(0)
    End Sub

    Public Sub mnuReportStockPrinted_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReportStockPrinted.Click
        Me.Refresh()
        Dim frm As New GSReportStockPrinted
        frm.EditReport()
    End Sub

    Public Sub mnuReportHistoryBook_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReportHistoryBook.Click
        Dim Report As New GSReportHistoryBook
        Dim range As New frmHistoryBook
        ' The range dialog is modal. Its canceled flag, destination and transaction bounds are
        ' read only after it closes, and the report runs only when the dialog was not cancelled.
        range.ShowDialog()
        Me.Refresh()
        If Not range.canceled Then
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            Report.EditReport(range.destination, range.firstTrans, range.LastTrans)
            Cursor = System.Windows.Forms.Cursors.Default
        End If
        range = Nothing
    End Sub

    Public Sub mnuReportStockSendCashDesk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReportStockSendCashDesk.Click
        Me.Refresh()
        Dim frm As New GSReportStockSend
        ' True is passed from the cash desk menu and False from the cash state menu. Otherwise the
        ' two handlers are identical.
        frm.EditReport(True)
    End Sub

    Public Sub mnuReportStockSendCashState_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReportStockSendCashState.Click
        Me.Refresh()
        Dim frm As New GSReportStockSend
        frm.EditReport(False)
    End Sub

    Public Sub mnuReportTermBook_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReportTermBook.Click
        Me.Refresh()
        ReportSTermBook(0)
    End Sub
#End Region

#Region "Menu Search handles"
    Public Sub mnuSearchClient_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSearchClient.Click
        frmSearchClient.ShowMe()
    End Sub

    Public Sub mnuSearchContractCustomer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSearchContractCustomer.Click
        frmSearchCustomer.ShowMe()
    End Sub

    Public Sub mnuSearchMoreInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSearchMoreInfo.Click
        frmSearchMoreInfo.ShowMe()
    End Sub

    Public Sub mnuSearchNumTicket_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSearchNumTicket.Click
        frmSearchTicketNumber.ShowMe()
    End Sub

    Public Sub mnuSearchPayment_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSearchPayment.Click
        frmSearchPayment.ShowMe()
    End Sub

    Public Sub mnuSearchTransaction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSearchTransaction.Click
        frmSearchTransaction.ShowMe()
    End Sub

    Public Sub mnuSearchVoucher_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSearchVoucher.Click
        ' Unlike the other searches, which go through ShowMe, this one creates a new voucher
        ' search window on every click and opens it with the non-modal Show.
        Call (New frmSearchVoucher).Show()
    End Sub

    Public Sub mnuStock_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuStock.Click
        ShowPaperConso(False)
        UpdateGrid(False)
    End Sub
#End Region

#Region "Menu Support handles"
    Public Sub mnuViewSupport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuViewSupport.Click
        ' The wait for pending requests and ReActivateTimer bracket the support dialog, so the two
        ' calls must stay paired around it. The recycle handler below uses the same pattern.
        MGUISale.WaitUntilRequestsInProcess(False, 0)

        frmGetSupport.ViewSupport()

        MGUISale.ReActivateTimer()
    End Sub

    Public Sub mnuRecycleSupport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRecycleSupport.Click
        MGUISale.WaitUntilRequestsInProcess(False, 0)

        frmGetSupport.RecycleSupport()

        MGUISale.ReActivateTimer()
    End Sub
#End Region

#End Region


#Region "Others controls handles"

    ''' <summary>
    ''' Controls whether cmdAdd is enabled while a payment amount is typed. Empty text or a lone "-"
    ''' disables it. After a transfer evidence, only negative amounts enable it: "-50" enables and
    ''' "50" disables. In all other cases, any nonzero amount enables it.
    ''' </summary>
    Private Sub mskAmountPay_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles mskAmountPay.Change
        Dim thisAmount As Double
        Dim LastOp As New GSale.GSOperation

        If Len(eventArgs.Text) > 12 Then
            ' Writing the text back through eventArgs limits the entry to 12 characters.
            eventArgs.Text = Strings.Left(eventArgs.Text, 12)
        End If

        If eventArgs.Text = "" Or eventArgs.Text = "-" Then
            cmdAdd.Enabled = False
        Else
            thisAmount = GB.StringToDouble(eventArgs.Text)
            GSL.FindLastOperation(LastOp)
            If LastOp.OperationType = GSale.GDeclaration.EOperation.EOTransfertEvidence Then
                If thisAmount < 0 Then
                    cmdAdd.Enabled = True
                Else
                    cmdAdd.Enabled = False
                End If
            Else
                If thisAmount <> 0 Then
                    cmdAdd.Enabled = True
                Else
                    cmdAdd.Enabled = False
                End If
            End If
        End If
    End Sub

    Private Sub mskAmountPay_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAmountPay.Enter
        ' The numeric fields call SetEnabledTape(True) when they are entered, while the ticket
        ' code and voucher fields call SetEnabledTape(False).
        SetEnabledTape(True)
    End Sub

    Private Sub mskAmountRePay_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles mskAmountRePay.Change
        ' Unlike the payment amount, a repay amount has no sign rule here. Only empty text or a
        ' value of zero disables cmdAdd.
        If eventArgs.Text = "" Then
            cmdAdd.Enabled = False
        ElseIf GB.StringToDouble(eventArgs.Text) <> 0 Then
            cmdAdd.Enabled = True
        Else
            cmdAdd.Enabled = False
        End If
    End Sub

    Private Sub mskAmountRePay_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAmountRePay.Enter
        SetEnabledTape(True)
    End Sub

    Private Sub mskQuantity_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mskQuantity.GotFocus
        ' The whole quantity is selected, so the next digit typed replaces it instead of being
        ' appended to it.
        mskQuantity.SelectionStart = 0
        mskQuantity.SelectionLength = Len(mskQuantity.Text)
    End Sub

    Private Sub mskQuantity_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskQuantity.TextChanged
        ' Edits are ignored until bComponentsLoaded is set. Empty text or "0" is replaced by
        ' MinQuantity. A value above MaxQuantity reverts to SOperation.Quantity, the last accepted
        ' quantity; a MaxQuantity of -1 means there is no upper limit. For example, with
        ' MaxQuantity 10, typing "12" restores the previous value. The restored text is selected
        ' so that it can be typed over.
        If bComponentsLoaded Then
            If mskQuantity.Text = "" Or mskQuantity.Text = "0" Then
                mskQuantity.Text = Trim(Str(MinQuantity))
                mskQuantity.SelectionStart = 0
                mskQuantity.SelectionLength = Len(mskQuantity.Text)
            ElseIf MaxQuantity <> -1 AndAlso mskQuantity.Text <> "-" AndAlso Trim(Str(CDbl(mskQuantity.Text))) > MaxQuantity Then
                mskQuantity.Text = Trim(Str(SOperation.Quantity))
                mskQuantity.SelectionStart = 0
                mskQuantity.SelectionLength = Len(mskQuantity.Text)
            Else
                SOperation.Quantity = GB.StringToInteger(mskQuantity.Text)
                ' The price is recalculated only when a ticket code is set and a price is
                ' displayed. DiscountMagCard can change TicketPrice, and in that case the price
                ' label is updated before the total is recomputed.
                If SOperation.TicketCode.Value <> "" And (lblTicketPrice.Text <> "" Or mskTicketPrice.Text <> "") Then
                    If SMMagCard.DiscountMagCard(SOperation, False) Then
                        lblTicketPrice.Text = GD.MainCurrency.FormatCurr(SOperation.TicketPrice.Value)
                    End If
                    UpdateSaleAmount()
                End If
            End If
        End If
    End Sub

    Private Sub mskQuantity_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskQuantity.Enter
        mskQuantity.SelectionStart = 0
        mskQuantity.SelectionLength = Len(mskQuantity.Text)
        SetEnabledTape(True)
    End Sub

    Private Sub mskQuantity_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles mskQuantity.KeyPress
        ' A "." moves focus to the ticket code when a quantity has been typed, and it is never
        ' inserted. Digits and backspace pass through. Every other key is swallowed.
        Select Case eventArgs.KeyChar
            Case "."
                If mskQuantity.Text <> "" Then
                    txtTicketCode.Focus()
                End If
                eventArgs.Handled = True
            Case "0" To "9", Chr(8)
            Case "-"
                ' A minus sign is allowed only in adjustment mode. For "nothing" or sale
                ' operations the cashier needs SAdjSubstractSale, and for cancel or cancel-sale
                ' operations the cashier needs SAdjSubstractCancel. AndAlso binds tighter than
                ' OrElse, which gives this pairing. The empty Then branch lets the key through.
                If UI.CurrentMode = GUISale.GDeclaration.EUISaleMode.EUISMadj AndAlso _
                    ((SOperation.OperationType = GSale.GDeclaration.EOperation.EONothing Or SOperation.OperationType = GSale.GDeclaration.EOperation.EOSale) AndAlso UI.Cashier.Allow("SAdjSubstractSale") OrElse _
                     (SOperation.OperationType = GSale.GDeclaration.EOperation.EOCancel Or SOperation.OperationType = GSale.GDeclaration.EOperation.EOCancelSale) AndAlso UI.Cashier.Allow("SAdjSubstractCancel")) Then
                Else
                    eventArgs.Handled = True
                End If

            Case Else
                eventArgs.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Returns True only when the text has the same length as GU.NODATE, contains no space, and
    ''' IsDate accepts it. The ByRef argument is not modified.
    ''' </summary>
    Private Function StringIsDate(ByRef s As String) As Boolean
        StringIsDate = False

        If Len(s) = GU.NODATE.Length AndAlso InStr(s, " ") = 0 Then
            If IsDate(s) Then
                StringIsDate = True
            End If
        End If
    End Function

    Private Sub txtTicketCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTicketCode.TextChanged
        On Error Resume Next

        ' The ticket code is decoded only while the box has focus, so text changes made while
        ' focus is elsewhere do not trigger a decode.
        If Not Me.ActiveControl Is txtTicketCode Then
            Exit Sub
        End If
        DecodeMskTicket(False)

    End Sub

    ''' <summary>
    ''' Splits the typed text into a ticket code and a number. Fewer than 3 characters clears the
    ''' ticket code. If the text from the third character on is numeric and starts with a digit, the
    ''' code is the first two characters plus SConfig.DefaultUnit: "AB12" gives "AB" plus the unit,
    ''' then 12. Otherwise, exactly 3 characters gives number 1 ("ABC" becomes "ABC1"), and a longer
    ''' text takes its first three characters as the code and the rest as the number ("ABC5" becomes
    ''' "ABC5").
    ''' </summary>
    Private Sub DecodeMskTicket(ByRef Refresh_Renamed As Boolean)

        Dim TicketCode As New GBasic.GBString
        Dim TicketNumber As Short
        Dim mskUnChange As String

        mskUnChange = txtTicketCode.Text
        If Len(mskUnChange) < 3 Then
            UpdateTicketCode("", True, Refresh_Renamed)
            Exit Sub
        End If

        ' The digit test on the third character is needed because IsNumeric alone also accepts
        ' text that begins with a sign or a space.
        If IsNumeric(Mid(mskUnChange, 3)) And InStr("0123456789", Mid(mskUnChange, 3, 1)) <> 0 Then
            TicketCode.Value = Strings.Left(mskUnChange, 2) & SConfig.DefaultUnit
            TicketNumber = GB.StringToInteger(RTrim(Mid(mskUnChange, 3)))
        Else
            If Len(mskUnChange) = 3 Then
                TicketCode.Value = mskUnChange
                TicketNumber = 1
            Else
                TicketCode.Value = Strings.Left(mskUnChange, 3)
                TicketNumber = GB.StringToInteger(RTrim(Mid(mskUnChange, 4)))
            End If
        End If

        ' Str puts a leading space before a positive number, and Trim removes it before the number
        ' is appended to the code.
        UpdateTicketCode(TicketCode.Value & Trim(Str(TicketNumber)), True, Refresh_Renamed)
    End Sub

    Private Sub txtTicketCode_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTicketCode.Enter
        ' The flag marks a fresh entry into the box. The Click handler uses it because the mouse
        ' click that gave the box focus would otherwise move the caret and drop the selection made
        ' here.
        bEnterTicketCode = True
        txtTicketCode.SelectAll()
        SetEnabledTape(False)
    End Sub

    Private Sub txtTicketCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTicketCode.Click
        ' Only the first click after entering the box selects everything. Later clicks place the
        ' caret normally.
        If bEnterTicketCode Then
            bEnterTicketCode = False
            txtTicketCode.SelectAll()
        End If
    End Sub

    Private Function IsUpperAlpha(ByVal c As Char) As Boolean
        ' Accepts the ASCII capitals and the accented capitals listed in the string.
        Return (c >= "A"c And c <= "Z"c) OrElse "ÇµÉÈÀÙÂÊÎÔÛÄËÏÖÜŸ".IndexOf(c) >= 0
    End Function

    ''' <summary>
    ''' The first three characters may be uppercase letters or digits, and every later character
    ''' must be a digit. Nothing and the empty string count as valid. For example, "AB1234" is
    ''' valid, but "ABCD" fails at its fourth character.
    ''' </summary>
    Private Function IsTicketCodeValid(ByVal TicketCode As String) As Boolean
        If TicketCode Is Nothing Then Return True
        For i As Integer = 0 To TicketCode.Length - 1
            Dim c As Char = TicketCode(i)
            If i < 3 Then
                If Not (IsUpperAlpha(c) OrElse Char.IsDigit(c)) Then Return False
            Else
                If Not Char.IsDigit(c) Then Return False
            End If
        Next
        Return True
    End Function

    Private Sub txtTicketCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTicketCode.KeyDown
        ' Alt+Down opens the ticket list and moves focus to it, and the key is marked handled so
        ' the text box ignores it.
        If (e.Modifiers = Keys.Alt) And (e.KeyCode = Keys.Down) Then
            e.Handled = True
            cboTicket.DroppedDown = True
            cboTicket.Focus()
        End If
    End Sub

    Private Sub txtTicketCode_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTicketCode.KeyPress
        Dim textBox As System.Windows.Forms.TextBox = DirectCast(sender, System.Windows.Forms.TextBox)
        If Char.IsControl(e.KeyChar) Then Return
        ' Builds the text as it would look after the key replaces the current selection, with the
        ' key upper-cased. For example, with "ABC" and the caret at the end, the key "x" gives
        ' "ABCX", which is rejected with a beep. Control characters such as backspace skip this
        ' check.
        Dim t As String = textBox.Text.Substring(0, textBox.SelectionStart) & Char.ToUpper(e.KeyChar) & textBox.Text.Substring(textBox.SelectionStart + textBox.SelectionLength)
        If Not IsTicketCodeValid(t) Then
            e.Handled = True
            Beep()
        End If
    End Sub


    ''' <summary>
    ''' The way the ticket price is entered depends on the ticket's price mode. In percent mode,
    ''' with a variable-discount price group, the entry is a discount percentage applied to P.Value.
    ''' In unit mode it is a number of units multiplied by P.Value. In any other case the entry is
    ''' the price itself. Afterwards, the linked-ticket label and the sale amount are refreshed.
    ''' </summary>
    Private Sub mskTicketPrice_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles mskTicketPrice.Change
        Dim Pourcent As Double

        If MyTicket.PriceMode = GData.GDeclaration.ETicketPriceMode.EPMPercent And MyPriceGroup.PGType = GData.GDeclaration.EPriceGroupType.EPGDiscountVariableTicket Then
            If eventArgs.Text = "" Then
                Pourcent = 0
            Else
                Pourcent = GB.StringToDouble(mskTicketPrice.Text)
            End If
            ' The percentage is capped at 100, so the discounted price does not go below zero. For
            ' example, with P.Value 80, entering 25 gives 60 after nearest rounding, and entering
            ' 150 is treated as 100 and gives 0.
            If Pourcent > 100 Then
                Pourcent = 100
            End If

            cmdAdd.Enabled = True
            SOperation.TicketPrice.Value = GD.MainCurrency.CalculateBusinessAmount(P.Value - ((P.Value * Pourcent) / 100), GData.GDeclaration.ERoundMode.ERMNearest)
            SOperation.NumberOfUnit = 0

        ElseIf MyTicket.PriceMode = GData.GDeclaration.ETicketPriceMode.EPMNumberUnit Then
            ' A "0" is replaced by the current NumberOfUnit, and the handler exits before touching
            ' the price. Any other entry sets the price to P.Value times the unit count: 12.5 with
            ' 4 units gives 50.
            If mskTicketPrice.Text = "0" Then
                mskTicketPrice.Text = SOperation.NumberOfUnit
                Exit Sub
            Else
                Dim NbrUnit As Short
                If eventArgs.Text = "" Then
                    NbrUnit = 0
                Else
                    NbrUnit = GB.StringToInteger(mskTicketPrice.Text)
                End If

                cmdAdd.Enabled = True
                SOperation.TicketPrice.Value = P.Value * NbrUnit
                SOperation.NumberOfUnit = NbrUnit
            End If
        Else
            ' For a free price, empty text disables cmdAdd and zeroes both the price and the unit
            ' count.
            If eventArgs.Text = "" Then
                cmdAdd.Enabled = False
                SOperation.TicketPrice.Value = 0
                SOperation.NumberOfUnit = 0
            Else
                cmdAdd.Enabled = True
                SOperation.TicketPrice.Value = GB.StringToDouble(mskTicketPrice.Text)
                SOperation.NumberOfUnit = 0
            End If
        End If

        ' When PLT.Value is nonzero, the label shows the ticket price plus PLT.Value. For example,
        ' a price of 30 with PLT.Value 5 shows 35.
        If PLT.Value <> 0 Then
            lblLinkTicket.Text = GD.MainCurrency.FormatCurr(SOperation.TicketPrice.Value + PLT.Value)
        End If
        UpdateSaleAmount()
    End Sub

    Private Sub mskVoucher_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskVoucher.TextChanged
        If bComponentsLoaded Then
            ' The voucher is stored trimmed, and only after bComponentsLoaded is set.
            SOperation.Voucher.Value = Trim(mskVoucher.Text)
        End If
    End Sub

    Private Sub mskVoucher_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskVoucher.Enter
        SetEnabledTape(False)
    End Sub

    Private Sub TDBGridSale_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGridSale.DoubleClick
        TapeProcess("Detail")
    End Sub

    ''' <summary>
    ''' Colours each grid cell. The operation type is read from column 2 and the transaction number
    ''' from column 1. Rows of the current transaction (MyTransactionCode) and all transfer evidence
    ''' rows use the background colour of their operation type. In other rows only column 4 is
    ''' coloured. For example, for a sale row of another transaction, column 4 gets the sale colour
    ''' and column 5 keeps the default.
    ''' </summary>
    Private Sub TDBGridSale_FetchCellStyle(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles TDBGridSale.FetchCellStyle
        Dim OpType As GSale.GDeclaration.EOperation
        Dim TransNumber As Integer
        Dim DefaultColor As System.Drawing.Color = System.Drawing.Color.FromArgb(System.Drawing.SystemColors.Control.ToArgb)

        ' Cells are read only when the table exists and has rows.
        If Not dtGridSale Is Nothing Then
            If dtGridSale.Rows.Count <> 0 Then
                OpType = GB.StringToInteger(TDBGridSale.Columns(2).CellText(eventArgs.Row))
                TransNumber = TDBGridSale.Columns(1).CellText(eventArgs.Row)

                ' Column 3 keeps the default colour, except on transfer evidence rows.
                If eventArgs.Col = 3 And OpType <> GSale.GDeclaration.EOperation.EOTransfertEvidence Then
                    eventArgs.CellStyle.BackColor = DefaultColor
                Else
                    If TransNumber = MyTransactionCode Or OpType = GSale.GDeclaration.EOperation.EOTransfertEvidence Then
                        ' On rows of the current transaction, column 10 is red, except when the
                        ' row is a transfer evidence.
                        If eventArgs.Col = 10 And OpType <> GSale.GDeclaration.EOperation.EOTransfertEvidence Then
                            eventArgs.CellStyle.BackColor = MeRed
                        Else
                            eventArgs.CellStyle.BackColor = GetBackColorOperationType(OpType)
                        End If
                    Else
                        If eventArgs.Col = 4 Then
                            eventArgs.CellStyle.BackColor = GetBackColorOperationType(OpType)
                        Else
                            eventArgs.CellStyle.BackColor = DefaultColor
                        End If
                    End If
                    ' For refund, repay and transfer evidence rows, column 9's text colour is set
                    ' to its background colour, so that column's text does not show.
                    If eventArgs.Col = 9 And (OpType = GSale.GDeclaration.EOperation.EORefund Or OpType = GSale.GDeclaration.EOperation.EORePay Or OpType = GSale.GDeclaration.EOperation.EOTransfertEvidence) Then
                        eventArgs.CellStyle.ForeColor = eventArgs.CellStyle.BackColor
                    End If
                    If eventArgs.Col = 7 And OpType <> GSale.GDeclaration.EOperation.EOTransfertEvidence Then
                        ' Column 7 is set to font size 10, except on transfer evidence rows.
                        eventArgs.CellStyle.Font = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeSize(eventArgs.CellStyle.Font, 10)
                    End If
                End If
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' With Refresh_Renamed set, only the combo's bound value changes. Otherwise the company code
    ''' is stored in SOperation, the contract customer combo is rebound to the query from
    ''' MakeReqContractCustomer with binding errors ignored, the locked contract customer may be
    ''' looked up, and a contract customer is then applied.
    ''' </summary>
    Public Sub UpdateTicketCompanyCode(ByRef NewValue As String, ByRef Refresh_Renamed As Boolean)
        Dim NewValueVB As New GBString
        Dim ResSet As GMDBResultSet
        Dim MainRecArtContractCustomer As String
        Dim MyContractCustomer As New GContractCustomer
        Dim FoundLockedContractCustomer As Boolean


        If Refresh_Renamed Then
            GComboCompany.BoundText = NewValue
        Else
            SOperation.TicketCompanyCode.Value = NewValue

            MainRecArtContractCustomer = GSaleManager.MakeReqContractCustomer()

            'Rinitialisation de GComboContractCustomer
            On Error Resume Next
            GComboContractCustomer.DSN = GD.DSN
            GComboContractCustomer.SQL = MainRecArtContractCustomer
            GComboContractCustomer.BoundColumn = "tCode"
            GComboContractCustomer.ListField = "CodeName"
            On Error GoTo 0

            'Lookup du codeClientSiege bloqu si la fonctionalit est active et si l'initialisation n'as pas t faite 
            If GGlobal.UI.CashDeskModel.LockContractCustomer.Value And Not bInitLockedContractCustomerDone Then
                ' The done flag is set before the query runs, so the lookup is not tried again
                ' even if the query fails.
                bInitLockedContractCustomerDone = True
                If GD.ExecuteQueryWithResultNoNbr(MainRecArtContractCustomer, ResSet) Then
                    Do While Not ResSet.EOF
                        NewValueVB.SQLToVB(ResSet.rdoColumns("tCode").Value)
                        ' The first contract customer that passes ValidateContractCustomerSale
                        ' becomes the locked one. After that, a row is checked only if it is the
                        ' configured default; a valid default replaces the first choice and stops
                        ' the loop. For example, valid rows X and then D (the default) end with D.
                        ' If D is not valid, X is kept. If no row is valid, LockedContractCustomer
                        ' is left unchanged.
                        If Not FoundLockedContractCustomer Or (NewValueVB.Value = GGlobal.SConfig.DefaultContractCustomer) Then
                            If GD.FindContractCustomer(GGlobal.SOperation.TicketCompanyCode, NewValueVB, MyContractCustomer) Then
                                If MyContractCustomer.ValidateContractCustomerSale Then
                                    Me.LockedContractCustomer = NewValueVB.Value
                                    FoundLockedContractCustomer = True
                                    If NewValueVB.Value = GGlobal.SConfig.DefaultContractCustomer Then
                                        Exit Do
                                    End If
                                End If
                            End If
                        End If
                        ResSet.MoveNext()
                    Loop
                    ResSet.Close()
                End If
            End If

            ' A contract customer already on the operation is kept. When none is set and
            ' Amountlabel is empty, the locked contract customer is used, or the configured
            ' default if there is none. When Amountlabel is set, the contract customer is cleared.
            If GGlobal.SOperation.ContractCustomerCode.Value <> "" Then
                UpdateContractCustomerCode(GGlobal.SOperation.ContractCustomerCode.Value, True)
            ElseIf GGlobal.SOperation.Amountlabel.Value = "" Then
                'Initialiser le C.S avec la dfinition locale
                UpdateContractCustomerCode(CStr(IIf(Me.LockedContractCustomer <> "", Me.LockedContractCustomer, GGlobal.SConfig.DefaultContractCustomer)), True)
            Else
                UpdateContractCustomerCode("", True)
            End If
        End If
    End Sub

End Class
