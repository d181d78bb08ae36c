' Manages the sale form's payment-type combos and the creation and deletion of operations held in
' the shared GGlobal.SOperation. AddSale checks the voucher and may re-date the last expense
' operation. It then calls BasicAddSale, which fills SOperation and adds one to InternalRef for
' each record it writes. For ticket operations, BasicAddSale writes the main operation, its
' supports and every linked ticket inside one GSL transaction, rolls back through RollBackAddSale
' on failure, and otherwise commits and prints through EditTickets. DeleteSale lowers InternalRef
' by the number of operations it cancelled.
#Region "Imports"

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms.DataGridViewContentAlignment
Imports System.Windows.Forms.DataGridViewCellStyle
Imports System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode

Imports Microsoft.VisualBasic.Compatibility.VB6

Imports GUI.GUIUtilities

Imports GSale.GDeclaration

Imports GBasic
Imports GData

Imports GData.GDeclaration
Imports GDevice
Imports GDevice.GDeclaration
Imports GGCLient
Imports GReport.GDeclaration

Imports System.Data.SqlClient
Imports GBasicCS.GBasicCS
#End Region

Partial Friend Class frmSale
    Inherits System.Windows.Forms.Form

#Region "Upgrade Support "
    ''' <summary>
    ''' Returns one shared form, creating a new one when none exists or the previous one was
    ''' disposed. m_InitializingDefInstance is True only while that constructor runs. The setter
    ''' replaces the shared instance, so the next Get returns the assigned form unless it is Nothing
    ''' or disposed.
    ''' </summary>
    Public Shared Property DefInstance() As frmSale
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmSale
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal value As frmSale)
            m_vb6FormDefInstance = value
        End Set
    End Property
#End Region


#Region "Variables"

#End Region

    Private Sub cboPaymentType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboPaymentType.SelectedIndexChanged
        ' The code combo holds the codes in the same order as the label combo, so copying the
        ' index selects the matching code. That code is then read back by the same index for
        ' UpdatePaymentType.
        cboPaymentTypeCode.SelectedIndex = cboPaymentType.SelectedIndex
        ' The flag is set before UpdatePaymentType runs, so it is already True when that call
        ' happens.
        OKSelectCurrency = True
        UpdatePaymentType(GetItemString(cboPaymentTypeCode, cboPaymentType.SelectedIndex), False)

    End Sub

    Private Sub cboPaymentType_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboPaymentType.Enter
        ' Entering the payment-type combo switches the tape off.
        SetEnabledTape(False)
    End Sub

    Private Sub cboRePaymentType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboRePaymentType.SelectedIndexChanged
        ' Keeps the repayment code combo on the same index as the label combo, as the payment-type
        ' handler does, and passes the matching code to UpdatePaymentType.
        cboRePaymentTypeCode.SelectedIndex = cboRePaymentType.SelectedIndex
        OKSelectCurrency = True
        UpdatePaymentType(GetItemString(cboRePaymentTypeCode, cboRePaymentType.SelectedIndex), False)
    End Sub

    ''' <summary>
    ''' Right-aligns the text in a column Nbr characters wide with the Format "@" placeholder, cuts
    ''' it to Nbr characters and appends one space as a separator. For example, "12.50" with Nbr 8
    ''' gives "   12.50 ".
    ''' </summary>
    Public Function TabulAmount(ByRef Text_Renamed As String, ByRef Nbr As Short) As String
        TabulAmount = Strings.Left(Support.Format(Text_Renamed, New String("@"c, Nbr)), Nbr) & " "
    End Function

    Public Function TabulTape(ByRef Text_Renamed As String, ByRef Nbr As Short) As String
        ' A Chr(0) value counts as empty. Because the parameter is ByRef, the caller's variable is
        ' also cleared.
        If Text_Renamed = Chr(0) Then Text_Renamed = ""
        ' Wraps the text in brackets, and the "!" makes Format fill from the left so the text is
        ' left-aligned. It is then cut to Nbr characters and a space is appended. For example,
        ' "ABC" with Nbr 8 gives "[ABC]    ", and an empty text gives "[]" padded to 8.
        TabulTape = Strings.Left(Support.Format("[" & Text_Renamed & "]", "!" & New String("@"c, Nbr)), Nbr) & " "
    End Function

    Private Sub cboRePaymentType_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboRePaymentType.Enter
        SetEnabledTape(False)
    End Sub

    ''' <summary>
    ''' Cancels DelSOperation either with its info or with repetition, depending on Repeat. Both
    ''' calls return through ByRef the counts of cancelled operations and supports. On failure
    ''' nothing else changes and False is returned.
    ''' </summary>
    Private Function DeleteSale(ByRef DelSOperation As GSale.GSOperation, ByRef Repeat As Boolean) As Boolean
        Dim NbOperationCancel As Short
        Dim NbSupportCancel As Short
        Dim ModifOK As Boolean

        ModifOK = True
        NbOperationCancel = 0
        NbSupportCancel = 0
        If Not Repeat Then
            ModifOK = DelSOperation.DeleteWithInfos(NbOperationCancel, NbSupportCancel, True)
        Else
            ModifOK = DelSOperation.DeleteWithRepeat(NbOperationCancel, NbSupportCancel, True)
        End If
        If ModifOK = True Then
            ' After a successful delete, the sale parameters are reloaded and the global reference
            ' counter is moved back by the number of cancelled operations. For example,
            ' InternalRef 10 with 3 operations cancelled becomes 7. The grid is then redrawn.
            GGlobal.SMMagCard.GetSaleParameter(GGlobal.SOperation, False)
            GGlobal.SOperation.InternalRef = GGlobal.SOperation.InternalRef - NbOperationCancel
            Call UpdateGrid(True)
        End If
        DeleteSale = ModifOK
    End Function

    ''' <summary>
    ''' Entry point for a normal sale: checks the voucher, handles a pending expense, then calls
    ''' BasicAddSale with default print and link modes and no automatic cancel.
    ''' </summary>
    Private Sub AddSale(ByVal ChooseSupportOK As Boolean)
        Dim Operation As GSale.GSOperation
        Dim MSK As System.Windows.Forms.Control

        ' The voucher check applies only when the operation has a contract customer.
        If GGlobal.SOperation.ContractCustomerCode.Value <> "" Then 'Que la VAE en vente sinon pas d'impacte sur le N Vaucher
            ' A voucher number is required but empty, so the cashier is warned with the customer
            ' name and focus moves to the voucher box. The sub exits before the wait cursor is
            ' set, so nothing has to be restored.
            If OKNumberOfVoucher() And GGlobal.SOperation.Voucher.Value = "" Then
                Dim Title_Renamed As String
                Dim MessageText As String
                Title_Renamed = GGlobal.MMessage.FindMessage(12, 24)
                MessageText = GGlobal.MMessage.FindMessage(12, 25) & " " & MyContractCustomer.Name.Value
                Call GUI.GMessageBox.Exclamation(Title_Renamed, MessageText)
                ' SetFocus takes its control ByRef, so the mask is passed through a Control
                ' variable and assigned back.
                MSK = mskVoucher
                Call UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(MSK)
                mskVoucher = MSK
                Exit Sub
            End If
        End If

        Me.Cursor = Cursors.WaitCursor

        Operation = New GSale.GSOperation
        ' Only in folder configuration: if the last recorded operation is an expense, it is
        ' re-dated to now and saved, and the transaction view is refreshed before the new sale is
        ' added.
        If (GGlobal.SConfig.Folder) Then
            'il faut annuler la dépense si il y a le compte client
            If (UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindLastOperation(Operation)) Then
                If (Operation.OperationType = GSale.GDeclaration.EOperation.EODepense) Then
                    Operation.OperationDate.Value = Now
                    Call Operation.Update(True)
                    Call UpdateSOperationTransaction(False)
                End If
            End If
        End If

        ' When the sale succeeds, the loyalty-card sale is stopped, sale parameters are reloaded
        ' for the next operation and the operation-type display is refreshed. When it fails, these
        ' steps are skipped.
        If BasicAddSale(ChooseSupportOK, False, GDeclaration.EEditTicketMode.DefaultMode, GDeclaration.ELinkTicketMode.ELTMDefault, False, "", "", Nothing) Then
            GGlobal.SMClient.StopSaleWithLoyalty()
            GGlobal.SMMagCard.GetSaleParameter(GGlobal.SOperation, False)
            Call UpdateOperationType(GGlobal.SOperation.OperationType, False)
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Crée les opérations de vente, de réservation, de dépôt ou de dépense
    ''' </summary>
    Public Function BasicAddSale(ByVal ChooseSupportOK As Boolean, ByVal Duplicate As Boolean, ByVal EditTicketMode As GDeclaration.EEditTicketMode, ByVal LinkTicketMode As GDeclaration.ELinkTicketMode, ByVal bAutomaticCancel As Boolean, Optional ByVal SupportCode As String = "", Optional ByVal RequiredSerialNumber As String = "", Optional ByVal Permission As GSDControl.PermissionView = Nothing) As Boolean
        ' The result is False whenever an Exit Function leaves before BasicAddSale is assigned.
        ' The default branch goes through the wait cursor reset and focus code first.
        Dim MSK As System.Windows.Forms.Control
        Dim LinkTicket As GLinkTicket
        Dim NumSmartTicket As Integer
        Dim SaleInternalRef As Double
        Dim MainSaleInternalRef As Double
        Dim FirstSaleInternalRef As Integer
        Dim CurrentSaleInternalRef As Double
        Dim ReferencesInternalRef As Double
        Dim OK As Boolean
        Dim ContinueOK As Boolean
        Dim PriceGroup As GData.GPriceGroup
        Dim LinkSaleOperation As GSale.GSOperation
        Dim OperationType As GSale.GDeclaration.EOperation
        Dim LinkTicketTicket As GData.GTicket
        Dim PriceGroupTicket As GData.GTicket
        ' This local shadows the form's TotalAmount. Me.TotalAmount is the sale total, while
        ' TotalAmount holds the paid amount converted to the main currency.
        Dim TotalAmount As Double

        'Initialisation
        LinkTicket = New GLinkTicket
        LinkSaleOperation = New GSale.GSOperation
        LinkTicketTicket = New GData.GTicket
        PriceGroupTicket = New GData.GTicket
        PriceGroup = New GData.GPriceGroup
        ContinueOK = True
        OK = True
        ' Only three branches are handled. For any other operation type, OK stays True, the
        ' transaction view is refreshed and True is returned without writing anything.
        Select Case GGlobal.SOperation.OperationType
            Case GSale.GDeclaration.EOperation.EORepaymentSoldeCB
                Call SetClient(GGlobal.SOperation)
                ' The paid amount is read from the payment mask in the payment currency.
                GGlobal.SOperation.CurrencyAmount.Value = UpgradeSupport.GBasicGBGlobal_definst.GB.StringToDouble(mskAmountPay.Text)
                ' In the main currency, the amount is used as is and the leftover goes through
                ' CalculPaymentDifference.
                If UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.Code.Value = GGlobal.SOperation.CurrencyCode.Value Then
                    GGlobal.SOperation.Amount.Value = GGlobal.SOperation.CurrencyAmount.Value
                    GGlobal.SOperation.Amountlabel.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(GGlobal.SOperation.Amount.Value)
                    GGlobal.SOperation.Difference.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CalculPaymentDifference(Me.TotalAmount - GGlobal.SOperation.Amount.Value)
                Else
                    ' In a foreign currency, the amount is converted to the main currency and
                    ' rounded to its precision.
                    ContinueOK = MyPaymentCurrency.Convert(GGlobal.SOperation.CurrencyAmount.Value, UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency, TotalAmount)
                    TotalAmount = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.RoundCurrencyPrecision(TotalAmount)
                    GGlobal.SOperation.Amountlabel.Value = MyPaymentCurrency.FormatCurr(GGlobal.SOperation.CurrencyAmount.Value)
                    GGlobal.SOperation.Amount.Value = TotalAmount
                    ' When the cashier typed exactly the currency total, Difference is the raw gap
                    ' between the sale total and the converted amount. For example, a total of
                    ' 100.00 and a converted amount of 99.99 give 0.01. Otherwise the gap goes
                    ' through CalculPaymentDifference.
                    If UpgradeSupport.GBasicGBGlobal_definst.GB.IsDoubleEQ(UpgradeSupport.GBasicGBGlobal_definst.GB.StringToDouble(mskAmountPay.Text), Me.CurrencyTotalAmount) Then
                        GGlobal.SOperation.Difference.Value = Me.TotalAmount - TotalAmount
                    Else
                        GGlobal.SOperation.Difference.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CalculPaymentDifference(Me.TotalAmount - GGlobal.SOperation.Amount.Value)
                    End If
                End If
                ContinueOK = GGlobal.SMClient.AffectationPayment(GGlobal.SOperation.ClientCompanyCode, GGlobal.SOperation.ClientCode)
                GGlobal.SOperation.Label.Value = MakeLabelPayment(False, MyPaymentType)
                ' Each new operation record takes the next internal reference.
                GGlobal.SOperation.InternalRef = GGlobal.SOperation.InternalRef + 1
                GGlobal.SOperation.TicketLabel.Value = MyPaymentType.Label.Value
                ' The cash desk is debited first. The operation is added only if that succeeds and
                ' the more-info dialog returns OK. Otherwise OK becomes False.
                OK = GGlobal.SMPT.Debit(GGlobal.SOperation, GGlobal.UI.CashDesk.Code)
                If OK Then
                    If AddNewPaymentMoreInfo() = System.Windows.Forms.DialogResult.OK Then
                        OK = GGlobal.MGUISale.AddNewUpdateSOperation(GGlobal.SOperation, GDeclaration.EAddNewUpdateSOperation.EAddNewMode, True)
                    Else
                        OK = False
                    End If
                End If
            Case GSale.GDeclaration.EOperation.EOAnnulation, GSale.GDeclaration.EOperation.EODuplicata, GSale.GDeclaration.EOperation.EOGratuity, GSale.GDeclaration.EOperation.EOPayment
                ' A refused quantity ends the function with False before anything is written.
                If ConfirmQuantity() = False Then
                    Me.Cursor = Cursors.Default
                    Exit Function
                End If
                ' A manual cancel operation opens the cancel-information dialog. For voucher
                ' operations, the dialog opens only if CashierCanCancel returns True; otherwise
                ' the cancel goes on without it. Closing the dialog with False aborts the function
                ' and returns focus to the quantity field.
                If bAutomaticCancel = False And UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsCancelOperation(GGlobal.SOperation.OperationType) Then
                    If (Not UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsVoucherOperation(GGlobal.SOperation.OperationType) OrElse Me.CashierCanCancel()) Then
                        Dim l_FCancel As New frmCancel 'Text : Demande de renseignements avant annulation
                        If l_FCancel.ShowMe(GGlobal.SOperation) = False Then
                            Me.Cursor = Cursors.Default
                            MSK = mskQuantity
                            Call UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(MSK)
                            mskQuantity = MSK
                            Exit Function
                        End If
                    End If
                End If
                ' Deposit is set only when the checkbox is both enabled and checked, so a checked
                ' but disabled box counts as no deposit.
                If chkDeposit.Enabled And chkDeposit.Checked Then
                    GGlobal.SOperation.Deposit.Value = True
                Else
                    GGlobal.SOperation.Deposit.Value = False
                End If
                ' The label is the start date followed by the ticket label on a new line. A date
                ' range is shown only when the end date falls on a later calendar day.
                If GGlobal.SOperation.EndValidityDate.DateIsNull Then
                    GGlobal.SOperation.Label.Value = DateToString(GGlobal.SOperation.StartValidityDate) & vbNewLine & MyTicket.Label.Value
                Else
                    If DateDiff(DateInterval.Day, GGlobal.SOperation.StartValidityDate.Value, GGlobal.SOperation.EndValidityDate.Value, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) = 0 Then
                        'cas particulier des IV d'une journée ≥ date1 ≤ date1+1 journee donc 0 jour
                        GGlobal.SOperation.Label.Value = DateToString(GGlobal.SOperation.StartValidityDate) & vbNewLine & MyTicket.Label.Value
                    Else
                        GGlobal.SOperation.Label.Value = DateToString(GGlobal.SOperation.StartValidityDate) & " -> " & GGlobal.SOperation.EndValidityDate.DateFormatString & vbNewLine & MyTicket.Label.Value
                    End If
                End If
                '(valeur du ticket * le nb de ticket)
                GGlobal.SOperation.Amount.Value = GGlobal.SOperation.Quantity * GGlobal.SOperation.TicketPrice.Value
                GGlobal.SOperation.CurrencyAmount.Value = GGlobal.SOperation.Amount.Value
                ' A refused magnetic-card debit aborts before the transaction begins and puts
                ' focus back on the quantity.
                If GGlobal.SMMagCard.OKDebitMagCard(GGlobal.SOperation) = False Then
                    Me.Cursor = Cursors.Default
                    MSK = mskQuantity
                    Call UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(MSK)
                    mskQuantity = MSK
                    Exit Function
                End If
                ' Cancel operations show the amount negated, for example -37.50. Other operations
                ' reset NumFirstTicket to 0.
                If (UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsCancelOperation(GGlobal.SOperation.OperationType)) Then
                    GGlobal.SOperation.Amountlabel.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(-GGlobal.SOperation.Amount.Value)
                Else
                    GGlobal.SOperation.NumFirstTicket = 0
                    GGlobal.SOperation.Amountlabel.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(GGlobal.SOperation.Amount.Value)
                End If
                ' The current reference and last ticket number are saved before anything is
                ' written, so RollBackAddSale can restore both if any later step fails.
                SaleInternalRef = GGlobal.SOperation.InternalRef
                NumSmartTicket = UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.NumLastTicket
                ' The sale timer is stopped for the length of the transaction. It is re-enabled
                ' only after EndTransaction on the success path.
                tmrSale.Enabled = False
                AddTicket = UpgradeSupport.GSaleGSLGlobal_definst.GSL.BeginTransaction()

                ' BeginTransaction failed, so the rollback is called with False.
                If AddTicket = False Then
                    'au cas ou en cas de vente liee à un circuit
                    Call RollBackAddSale(False, SaleInternalRef, NumSmartTicket)
                    Exit Function
                End If

                ' The main operation takes the next internal reference.
                GGlobal.SOperation.InternalRef = GGlobal.SOperation.InternalRef + 1
                ' Linked tickets are built only in default link mode and when the magnetic card
                ' allows it. Otherwise the linked list is emptied so that no linked ticket from an
                ' earlier sale is added.
                If LinkTicketMode = GDeclaration.ELinkTicketMode.ELTMDefault Then
                    If GGlobal.SMMagCard.OKAddNewLinkTicket Then
                        Call AddNewLinkTicket(False, bAutomaticCancel)
                    Else
                        Call GGlobal.MGUISale.DeleteAllLinkTicket()
                    End If
                Else
                    Call GGlobal.MGUISale.DeleteAllLinkTicket()
                End If

                'si les tickets liés ne peuvent être créés, est ce qu'il faut annuler la vente ?
                If AddTicket = False Then
                    Call RollBackAddSale(True, SaleInternalRef, NumSmartTicket)
                    Exit Function
                End If

                ' The print counters start at -2. In sale mode with printing enabled,
                ' NumberOfPrinted becomes -1: for non-cancel operations when the ticket is
                ' printable, and for cancel operations when its CRetraining flag is set.
                GGlobal.SOperation.NumberOfPrinted = -2
                GGlobal.SOperation.NumberOfDuplicate = -2
                If GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale Then
                    If Not UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsCancelOperation(GGlobal.SOperation.OperationType) Then
                        If MyTicket.Printable.Value And GGlobal.UI.PrintEnabled Then
                            GGlobal.SOperation.NumberOfPrinted = -1
                        End If
                    ElseIf MyTicket.CRetraining.Value And GGlobal.UI.PrintEnabled Then
                        GGlobal.SOperation.NumberOfPrinted = -1
                    End If
                End If
                Call SetClient(GGlobal.SOperation)
                Call SetOrder(GGlobal.SOperation)
                ' Writes the main operation. Its reference, type and first ticket number are kept
                ' because ChooseSupport and the linked-ticket loop change the shared operation.
                AddTicket = GGlobal.MGUISale.AddNewUpdateSOperation(GGlobal.SOperation, GDeclaration.EAddNewUpdateSOperation.EAddNewMode, False)

                If AddTicket Then
                    MainSaleInternalRef = GGlobal.SOperation.InternalRef
                    OperationType = GGlobal.SOperation.OperationType
                    FirstSaleInternalRef = GGlobal.SOperation.NumFirstTicket
                    ' Adds the supports for the main operation and can move InternalRef and
                    ' OperationType. It receives the caller's SupportCode and Permission.
                    AddTicket = ChooseSupport(GGlobal.SOperation, SupportCode, ChooseSupportOK, Duplicate, True, Nothing, Permission, False)
                End If

                If AddTicket Then
                    ' Extra info must attach to the main operation, so its reference and type are
                    ' put back for AddNewMoreInfo and the magnetic-card info. The highest
                    ' reference is then restored so numbering continues after the support records.
                    CurrentSaleInternalRef = GGlobal.SOperation.InternalRef
                    GGlobal.SOperation.InternalRef = MainSaleInternalRef
                    GGlobal.SOperation.OperationType = OperationType
                    Call AddNewMoreInfo(MyTicket, (GGlobal.SOperation.Quantity), False)
                    GGlobal.SMMagCard.AddMoreInfoMagCard(GGlobal.SOperation, False)
                    GGlobal.SOperation.InternalRef = CurrentSaleInternalRef
                End If
                'vente
                If AddTicket Then
                    ' Walks the linked tickets and reuses the shared operation for each one. The
                    ' loop stops at the end of the list or at the first failure.
                    ContinueOK = GGlobal.MGUISale.FindFirstLinkTicket(LinkTicket)
                    Do While ContinueOK
                        ' The end date is recomputed from the price group for the linked ticket's
                        ' usage. If the ticket and price group are found but the computation
                        ' fails, the end date is cleared. If the lookup fails, the previous end
                        ' date is kept.
                        If UpgradeSupport.GDataGDGlobal_definst.GD.FindTicketWithoutKeyInPG(GGlobal.SOperation.PriceGroupCode, GGlobal.SOperation.TicketCompanyCode, LinkTicket.Code, LinkTicket.Usage, PriceGroupTicket) Then
                            If UpgradeSupport.GDataGDGlobal_definst.GD.FindPriceGroup(GGlobal.SOperation.CompanyCode, GGlobal.SOperation.PriceGroupCode, PriceGroup) Then
                                If (Not PriceGroupTicket.CalculateStopValidityDateInPG(PriceGroup, GGlobal.SOperation.StartValidityDate, LinkTicket.Usage, GGlobal.SOperation.EndValidityDate)) Then
                                    GGlobal.SOperation.EndValidityDate.SetDateNull()
                                End If
                            End If
                        End If
                        ' The quantity is the linked quantity scaled by the link factor. For
                        ' example, 2 tickets with a link quantity of 3 give 6.
                        GGlobal.SOperation.Quantity = LinkTicket.Quantity * LinkTicket.LinkQuantity
                        GGlobal.SOperation.LinkQuantity = LinkTicket.LinkQuantity
                        GGlobal.SOperation.TicketCode.Value = LinkTicket.Code.Value
                        GGlobal.SOperation.Usage = LinkTicket.Usage
                        GGlobal.SOperation.TicketMinUnit = LinkTicket.MinUnit
                        GGlobal.SOperation.TicketLabel.Value = LinkTicket.TicketLabel.Value
                        GGlobal.SOperation.Label.Value = vbNewLine & LinkTicket.Label.Value
                        ' The linked operation type is derived from the saved main type, not from
                        ' the current one, which the previous pass changed.
                        GGlobal.SOperation.OperationType = UpgradeSupport.GSaleGSLGlobal_definst.GSL.LinkToMainOperation(OperationType)
                        ' Each linked operation takes a new reference and points back to the main
                        ' sale through MainInternalRef.
                        GGlobal.SOperation.InternalRef = GGlobal.SOperation.InternalRef + 1
                        GGlobal.SOperation.MainInternalRef = MainSaleInternalRef
                        GGlobal.SOperation.TicketPrice.Value = LinkTicket.UnitPrice.Value
                        GGlobal.SOperation.DiscountRate.Value = LinkTicket.DiscountRate.Value
                        GGlobal.SOperation.Amount.Value = LinkTicket.Amount.Value
                        GGlobal.SOperation.CurrencyAmount.Value = GGlobal.SOperation.Amount.Value
                        GGlobal.SOperation.NumFirstTicket = 0
                        GGlobal.SOperation.NumControlTicket = 0

                        'Correction BQ 23576 Bug impression de tickets sans annulation dans le cas d'un pass etudiant
                        If LinkTicket.bPrintedApart And UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsCancelOperation(GGlobal.SOperation.OperationType) Then
                            If (Not UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsVoucherOperation(GGlobal.SOperation.OperationType) OrElse Me.CashierCanCancel()) Then
                                Dim l_FCancel As New frmCancel 'Text : Demande de renseignements avant annulation
                                If l_FCancel.ShowMe(GGlobal.SOperation) = False Then
                                    AddTicket = False
                                End If
                            End If
                        End If
                        'Fin correction BQ 23576
                        If AddTicket Then
                            If GGlobal.SMMagCard.OKDebitMagCard(GGlobal.SOperation) = False Then
                                AddTicket = False
                            End If
                        End If
                        If AddTicket Then
                            Call SetClient(GGlobal.SOperation)
                            Call SetOrder(GGlobal.SOperation)
                            If UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsCancelOperation(GGlobal.SOperation.OperationType) Then
                                GGlobal.SOperation.Amountlabel.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(-GGlobal.SOperation.Amount.Value)
                            Else
                                GGlobal.SOperation.Amountlabel.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(GGlobal.SOperation.Amount.Value)
                            End If
                            GGlobal.SOperation.NumberOfPrinted = -2
                            GGlobal.SOperation.NumberOfDuplicate = -2
                            ' A linked ticket with its own print count keeps that count when
                            ' printing is enabled. Otherwise it takes the main sale's first ticket
                            ' number. NumFirstTicket was zeroed above, so that second branch runs
                            ' whenever the first does not.
                            If LinkTicket.NumberOfPrinted <> -2 And GGlobal.UI.PrintEnabled Then
                                GGlobal.SOperation.NumberOfPrinted = LinkTicket.NumberOfPrinted
                            ElseIf GGlobal.SOperation.NumFirstTicket = 0 Then
                                GGlobal.SOperation.NumFirstTicket = FirstSaleInternalRef
                            End If

                            'les valeurs de taux de réduction et de la TVA sont recopiés du ticket lié
                            GGlobal.SOperation.TaxRate.Value = LinkTicket.TaxRate.Value
                            GGlobal.SOperation.DiscountRate.Value = LinkTicket.DiscountRate.Value

                            'ajout dans L_OP de l'opération courante
                            AddTicket = GGlobal.MGUISale.AddNewUpdateSOperation(GGlobal.SOperation, GDeclaration.EAddNewUpdateSOperation.EAddNewMode, False)
                        End If
                        If AddTicket Then
                            ' Same pattern as for the main operation. Supports are added, then the
                            ' linked operation's reference is restored so its extra info,
                            ' magnetic-card info and loyalty-card info attach to it. Finally the
                            ' highest reference is put back.
                            ReferencesInternalRef = GGlobal.SOperation.InternalRef
                            'ajout des supports et remontées
                            AddTicket = ChooseSupport(GGlobal.SOperation, "", ChooseSupportOK, Duplicate, True, Nothing, Nothing, False)

                            CurrentSaleInternalRef = GGlobal.SOperation.InternalRef
                            GGlobal.SOperation.InternalRef = ReferencesInternalRef
                            If LinkTicket.MoreInfoLink.Value Then
                                ContinueOK = UpgradeSupport.GDataGDGlobal_definst.GD.FindTicketWithoutKey(GGlobal.SOperation.TicketCompanyCode, GGlobal.SOperation.TicketCode, GGlobal.SOperation.Usage, LinkTicketTicket)
                                If ContinueOK Then
                                    Call AddNewMoreInfo(LinkTicketTicket, GGlobal.SOperation.Quantity, False)
                                End If
                            End If
                            GGlobal.SMMagCard.AddMoreInfoMagCardLinkTicket(GGlobal.SOperation, LinkTicket.LOptional.Value, False)
                            GGlobal.SMClient.AddMoreInfoLoyaltyCard(GGlobal.SOperation, False)
                            GGlobal.SOperation.InternalRef = CurrentSaleInternalRef
                        End If
                        If AddTicket Then
                            ContinueOK = GGlobal.MGUISale.FindNextLinkTicket(LinkTicket)
                        Else
                            ' After a failure, the main operation type is restored before the
                            ' rollback, and the loop ends.
                            GGlobal.SOperation.OperationType = OperationType
                            ContinueOK = False
                        End If
                    Loop
                End If

                'si les tickets liés ne peuvent être créés, la vente est annulée
                If AddTicket = False Then
                    Call RollBackAddSale(True, SaleInternalRef, NumSmartTicket)
                    Call UpdateOperationType(GGlobal.SOperation.OperationType, True)
                    Exit Function
                End If

                ' Commits every record written since BeginTransaction.
                Call UpgradeSupport.GSaleGSLGlobal_definst.GSL.EndTransaction(True)

                tmrSale.Enabled = True
                ' The loop left the linked operation type in SOperation, so the main type is
                ' restored.
                GGlobal.SOperation.OperationType = OperationType
                ' During a loyalty-card sale, the current badge number replaces the required
                ' serial number passed in.
                If (bSaleWithLoyaltyCard = True) And (Not UpgradeSupport.GGCLientGGCGlobal_definst.GGC.Client Is Nothing) AndAlso (Not UpgradeSupport.GGCLientGGCGlobal_definst.GGC.Client.CurrentBadgeHisto Is Nothing) Then
                    RequiredSerialNumber = UpgradeSupport.GGCLientGGCGlobal_definst.GGC.Client.CurrentBadgeHisto.NumBadge.Value
                End If
                If Not EditTicketMode = GDeclaration.EEditTicketMode.NoPrint Then
                    ' Printing starts from the main sale's reference, so EditTickets can reload
                    ' the main operation.
                    Call EditTickets(MainSaleInternalRef, EditTicketMode, RequiredSerialNumber, Nothing, Nothing, Nothing, Nothing, Nothing, Permission)
                End If
            Case GSale.GDeclaration.EOperation.EORepayment
                Call SetClient(GGlobal.SOperation)
                ' The repayment amount is stored negated. For example, an entry of 20 gives a
                ' currency amount of -20, and it is compared with the negated currency total.
                GGlobal.SOperation.CurrencyAmount.Value = -UpgradeSupport.GBasicGBGlobal_definst.GB.StringToDouble(mskAmountRePay.Text)
                If UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.Code.Value = GGlobal.SOperation.CurrencyCode.Value Then
                    GGlobal.SOperation.Amount.Value = GGlobal.SOperation.CurrencyAmount.Value
                    GGlobal.SOperation.Amountlabel.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(GGlobal.SOperation.Amount.Value)
                    ' Same conversion and difference rules as the payment branch, but using
                    ' CalculRepaymentDifference.
                    GGlobal.SOperation.Difference.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CalculRepaymentDifference(Me.TotalAmount - GGlobal.SOperation.Amount.Value)
                Else
                    ContinueOK = MyPaymentCurrency.Convert(GGlobal.SOperation.CurrencyAmount.Value, UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency, TotalAmount)
                    TotalAmount = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.RoundCurrencyPrecision(TotalAmount)
                    GGlobal.SOperation.Amountlabel.Value = MyPaymentCurrency.FormatCurr(GGlobal.SOperation.CurrencyAmount.Value)
                    GGlobal.SOperation.Amount.Value = TotalAmount
                    If UpgradeSupport.GBasicGBGlobal_definst.GB.IsDoubleEQ(UpgradeSupport.GBasicGBGlobal_definst.GB.StringToDouble(mskAmountRePay.Text), -Me.CurrencyTotalAmount) Then
                        GGlobal.SOperation.Difference.Value = Me.TotalAmount - TotalAmount
                    Else
                        GGlobal.SOperation.Difference.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CalculRepaymentDifference(Me.TotalAmount - GGlobal.SOperation.Amount.Value)
                    End If
                End If
                ContinueOK = GGlobal.SMClient.AffectationPayment(GGlobal.SOperation.ClientCompanyCode, GGlobal.SOperation.ClientCode)
                GGlobal.SOperation.Label.Value = MakeLabelPayment(True, MyPaymentType)
                GGlobal.SOperation.InternalRef = GGlobal.SOperation.InternalRef + 1
                GGlobal.SOperation.TicketLabel.Value = MyPaymentType.Label.Value
                ' OK is still True here, so the repayment is added only when the more-info dialog
                ' returns OK.
                If OK Then
                    If AddNewPaymentMoreInfo() = System.Windows.Forms.DialogResult.OK Then
                        OK = GGlobal.MGUISale.AddNewUpdateSOperation(GGlobal.SOperation, GDeclaration.EAddNewUpdateSOperation.EAddNewMode, True)
                    Else
                        OK = False
                    End If
                End If
        End Select

        If OK Then
            ' The transaction view is refreshed only on success.
            Call UpdateSOperationTransaction(True)
        End If
        BasicAddSale = OK

    End Function

    ''' <summary>
    ''' Prints only when OKAuFilDeLeau returns True or the mode forces immediate printing; otherwise
    ''' nothing happens.
    ''' </summary>
    Public Sub EditTickets(ByRef MainInternalRef As Double, ByRef EditTicketMode As GDeclaration.EEditTicketMode, Optional ByRef RequiredSerialNumber As String = "", Optional ByRef PersoClient As GDevice.GPersoClient = Nothing, Optional ByRef InitialRTicket As GDevice.GRTicketCode = Nothing, Optional ByRef SpecialPrintingFormat As GData.GPrintingFormat = Nothing, Optional ByRef BadgeHistoToEdit As GGCLient.GBadgeHisto = Nothing, Optional ByRef EndBatch As GBasic.GBBoolean = Nothing, Optional ByVal Permission As GSDControl.PermissionView = Nothing)

        Dim EditOperation As GSale.GSOperation

        EditOperation = New GSale.GSOperation
        If OKAuFilDeLeau() Or EditTicketMode = GDeclaration.EEditTicketMode.ForceImmediate Then
            'on doit réinjecter les valeurs de la vente principale dans l'opération
            Call UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindSOperation(MainInternalRef, EditOperation)
            Call GGlobal.MGUISale.EditTicket(EditOperation, RequiredSerialNumber, PersoClient, InitialRTicket, SpecialPrintingFormat, BadgeHistoToEdit, EndBatch, Permission)
            ' Linked tickets are printed after the main one, and only when the reloaded operation
            ' is a main operation.
            If UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsMainOperation(EditOperation.OperationType) Then
                Call EditLinkTickets(EditOperation, True)
            End If
        End If

    End Sub
End Class
