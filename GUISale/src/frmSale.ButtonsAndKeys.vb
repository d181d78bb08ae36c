' Handles the sale form's buttons and keystrokes, and keeps ticket numbers consistent on
' operations that are linked to a main sale. A key press is looked up as a tape and sent on to
' ticket or price group selection, to the payment type or to tape processing, while the
' function-key button arrays go through cmdClickKeyBoard with a modifier group. Delete and Modify
' read the internal reference from the selected grid row, load that operation and remove it;
' Modify then puts its codes and quantity back into the entry fields. EditAllOperations walks the
' operations of a transaction and renumbers the linked tickets of each main operation through
' EditLinkTickets.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Partial Friend Class frmSale
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Re-entry guard for frmSale_KeyDown: it is set on entry and cleared at the end, so a key
	''' event raised while another is still being processed returns at once.
	''' </summary>
	Dim q As Boolean
	
	''' <summary>
	''' Walks the operations linked to MainSOperation and passes each to EditTicket when
	''' bEditLinkTickets is True. Links whose NumberOfPrinted is -2 get their first and control
	''' ticket numbers recomputed and are saved in update mode.
	''' </summary>
	Private Sub EditLinkTickets(ByRef MainSOperation As GSale.GSOperation, ByVal bEditLinkTickets As Boolean)
		Dim EditSOper As GSale.GSOperation
		Dim CautionSOperation As GSale.GSOperation
		Dim Status As Boolean
		Dim Quantity As Integer
		
		EditSOper = New GSale.GSOperation
		CautionSOperation = New GSale.GSOperation
		
		' When no link exists, Status is False and the loop body never runs.
		Status = MainSOperation.FindFirstSOperationLinkTicket(EditSOper, True)
		
		While Status
			If bEditLinkTickets Then
				GGlobal.MGUISale.EditTicket(EditSOper, "", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
			End If
			
			' Only links marked -2 are renumbered and saved; other links are at most passed to
			' EditTicket and then skipped.
			If EditSOper.NumberOfPrinted = -2 Then
				If Not UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsCancelOperation(MainSOperation.OperationType) Then 
		'Case of a Sale
					If EditSOper.CautionInternalRef Then
						' A caution reference equal to the main operation's own reference reuses
						' the main operation without a lookup. Otherwise it is looked up, and the
						' main operation is the fallback if the lookup fails.
						If EditSOper.CautionInternalRef = MainSOperation.InternalRef Then
							CautionSOperation = MainSOperation
						Else 
							CautionSOperation = New GSale.GSOperation
							If Not UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindSOperation(EditSOper.CautionInternalRef, CautionSOperation) Then
								CautionSOperation = MainSOperation
							End If
						End If
						' NumFirstTicket holds a count here, possibly negative, and it is used as
						' an offset from the caution operation's numbers. Example: caution first
						' ticket 1000 and a stored -3 give Quantity 3, so the new first ticket is
						' 1000 + 3 - 1 = 1002. The control number is computed the same way, and
						' both become 0 when the caution's first ticket is 0.
						Quantity = Abs(EditSOper.NumFirstTicket)
						If CautionSOperation.NumFirstTicket Then
							EditSOper.NumFirstTicket = CautionSOperation.NumFirstTicket + Quantity - 1
							EditSOper.NumControlTicket = CautionSOperation.NumControlTicket + Quantity - 1
						Else 
							EditSOper.NumFirstTicket = 0
							EditSOper.NumControlTicket = 0
						End If
					Else 
						' A link without a caution reference simply takes the main operation's
						' numbers.
						EditSOper.NumFirstTicket = MainSOperation.NumFirstTicket
						EditSOper.NumControlTicket = MainSOperation.NumControlTicket
					End If
				Else 
		' Case of a Cancel
					If CBool(EditSOper.CautionInternalRef) And EditSOper.NumFirstTicket < 0 Then
						' For a cancel, the offset applies only when a caution reference is set
						' and NumFirstTicket is negative. Unlike the sale case, first and control
						' numbers are tested apart, so one can be offset while the other becomes
						' 0.
						If EditSOper.CautionInternalRef = MainSOperation.InternalRef Then
							CautionSOperation = MainSOperation
						Else 
							CautionSOperation = New GSale.GSOperation
							If Not UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindSOperation(EditSOper.CautionInternalRef, CautionSOperation) Then
								CautionSOperation = MainSOperation
							End If
						End If
						Quantity = Abs(EditSOper.NumFirstTicket)
						If CautionSOperation.NumFirstTicket Then
							EditSOper.NumFirstTicket = CautionSOperation.NumFirstTicket + Quantity - 1
						Else 
							EditSOper.NumFirstTicket = 0
						End If
						If CautionSOperation.NumControlTicket Then
							EditSOper.NumControlTicket = CautionSOperation.NumControlTicket + Quantity - 1
						Else
							EditSOper.NumControlTicket = 0
						End If
					Else 
						' Only numbers still at zero are filled from the main operation; nonzero
						' numbers are kept.
						If EditSOper.NumControlTicket = 0 Then EditSOper.NumControlTicket = MainSOperation.NumControlTicket
						If EditSOper.NumFirstTicket = 0 Then EditSOper.NumFirstTicket = MainSOperation.NumFirstTicket
					End If
				End If
				
				Status = GGlobal.MGUISale.AddNewUpdateSOperation(EditSOper, GDeclaration.EAddNewUpdateSOperation.EUpdateMode, True)
			End If
			
			' Advances to the next link; the loop ends when this returns False.
			Status = MainSOperation.FindNextSOperationLinkTicket(EditSOper)
		End While
	End Sub
	
	''' <summary>
	''' Edits every operation of the given transaction, and for main operations also renumbers their
	''' links.
	''' </summary>
	Private Sub EditAllOperations(ByVal EditTransactionCode As Integer)
		Dim EditSOper As GSale.GSOperation
		Dim Status As Boolean
		
		EditSOper = New GSale.GSOperation
		
		Status = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindFirstSOperationToEdit(EditTransactionCode, EditSOper)
		
		If Status = True Then
			' The status bar message appears only when at least one operation is found, and it is
			' cleared after the loop.
			SetStatusBarText(GGlobal.MMessage.FindMessage(1, 92))
			
			While Status
				GGlobal.MGUISale.EditTicket(EditSOper, "", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
				If UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsMainOperation(EditSOper.OperationType) Then
					' False is passed so the links are renumbered without being sent to EditTicket
					' again.
					EditLinkTickets(EditSOper, False)
				End If
				Status = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindNextSOperationToEdit(EditSOper)
			End While
			SetStatusBarText("")
		End If
	End Sub
	Public Function DateToString(ByRef BDate As GBasic.GBDate) As String
		If Not BDate.DateIsNull Then
			Dim dateFormat As String = BDate.DateFormatString
			' The date text is parsed back with CDate and compared with the stored value. A
			' nonzero difference in seconds means there is a time part, so " hh:nn" is appended.
			' Example: a value at 14:30 differs by 52200 seconds and shows the time, while a value
			' at midnight differs by 0 and shows the date only.
			Dim iNbSec As Long = VB.DateDiff(VB.DateInterval.Second, BDate.Value, CDate(dateFormat))
			If iNbSec Then
				DateToString = dateFormat & BDate.FormatString(" hh:nn")
			Else 
				DateToString = dateFormat
			End If
		Else 
			DateToString = ""
		End If
	End Function
	
	''' <summary>
	''' Undoes an interrupted add. The transaction is ended with False only when RollBack is set,
	''' but the internal reference and last ticket number are always restored, and the cursor and
	''' sale timer are reset.
	''' </summary>
	Public Sub RollBackAddSale(ByRef RollBack As Boolean, ByRef InitialInternalRef As Double, ByRef InitialLastNumTicket As Integer)
		If RollBack Then
			UpgradeSupport.GSaleGSLGlobal_definst.GSL.EndTransaction(False)
		End If

		GGlobal.SOperation.InternalRef = InitialInternalRef
		UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.NumLastTicket = InitialLastNumTicket
		Cursor = System.Windows.Forms.Cursors.Default
		tmrSale.Enabled = True
	End Sub
	
	Private Sub chkDeposit_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDeposit.CheckStateChanged
		' Changes made before the components are loaded are ignored.
		If bComponentsLoaded Then
			' The deposit flag is True only when the box is both enabled and checked.
			If chkDeposit.Enabled And chkDeposit.Checked Then
				GGlobal.SOperation.Deposit.Value = True
			Else
				GGlobal.SOperation.Deposit.Value = False
			End If
			SetFocusOperationType()
		End If 
	End Sub
	
	Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		AddSale(False)
	End Sub
	
	Private Sub cmdAdd_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Enter
		SetEnabledTape(True)
	End Sub
	
	Private Sub cmdAltF_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAltF.Click
		Dim Index As Short = cmdAltF.GetIndex(eventSender)
		cmdClickKeyBoard(Index, 4)
	End Sub
	
	Private Sub cmdAltF_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAltF.Enter
		Dim Index As Short = cmdAltF.GetIndex(eventSender)
		SetEnabledTape(True)
	End Sub
	
	Private Sub cmdF_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdF.Enter
		Dim Index As Short = cmdF.GetIndex(eventSender)
		SetEnabledTape(True)
	End Sub
	
	''' <summary>
	''' MouseDown fires before Click, so this flag is already set when the click handler runs
	''' cmdClickKeyBoard.
	''' </summary>
	Private Sub cmdF_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdF.MouseDown
		ChooseTicketWithMouse = True
	End Sub
	
	Private Sub cmdAltF_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdAltF.MouseDown
		ChooseTicketWithMouse = True
	End Sub
	
	Private Sub cmdFidelity_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFidelity.Click
		' Rental takes precedence: the client screen opens only when rental is not allowed.
		If GGlobal.SMRental.IsRentalAllowed Then
			GGlobal.SMRental.ShowMainRental()
		ElseIf GGlobal.SMClient.IsClientAllowed Then
			GGlobal.SMClient.ShowClient(DefInstance, GGlobal.UI.CompanyCode, GGCLient.GDeclaration.ECallMode.ENormalMode, True, 0)
		End If
	End Sub
	
	Private Sub cmdMagneticCard_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMagneticCard.Click
		GGlobal.SMMagCard.ShowMagCard(GGlobal.SOperation)
	End Sub
	
	Private Sub cmdOrder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOrder.Click
		GGlobal.SMOrder.ShowMainOrder(DefInstance)
	End Sub
	
	Private Sub cmdShiftF_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdShiftF.MouseDown
		ChooseTicketWithMouse = True
	End Sub
	
	Private Sub cmdCtrlF_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdCtrlF.MouseDown
		ChooseTicketWithMouse = True
	End Sub
	
	Private Sub cmdShiftF_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdShiftF.Enter
		Dim Index As Short = cmdShiftF.GetIndex(eventSender)
		SetEnabledTape(True)
	End Sub
	
	Private Sub cmdCtrlF_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCtrlF.Enter
		Dim Index As Short = cmdCtrlF.GetIndex(eventSender)
		SetEnabledTape(True)
	End Sub
	
	Private Sub cmdCalculate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCalculate.Click
		GUI.GCalculate.Show()
	End Sub
	
	Private Sub cmdCtrlF_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCtrlF.Click
		Dim Index As Short = cmdCtrlF.GetIndex(eventSender)
		cmdClickKeyBoard(Index, 2)
	End Sub
	
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim Selected As Integer
		Dim Status As Boolean
		Dim InternalRef As Double
		
		Dim SOperation As GSale.GSOperation
		
		SOperation = New GSale.GSOperation
		
		'Get the internal ref. of the current line item
		Selected = TDBGridSale.Bookmark
		' Column 0 of the bookmarked row holds the operation's internal reference as text.
		InternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.StringToDouble(TDBGridSale.Columns.Item(0).CellValue(Selected))
		Status = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindSOperation(InternalRef, SOperation)
		
		' When the reference is not found, nothing changes.
		If Status = True Then
			DeleteSale(SOperation, True)
			UpdateSOperationTransaction(True)
			
			' Both buttons are disabled because the selected line no longer exists.
			cmdDelete.Enabled = False
			cmdModify.Enabled = False
			
			UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(mskQuantity)
		End If
	End Sub
	
	Private Sub cmdDelete_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Enter
		SetEnabledTape(True)
	End Sub
	
	''' <summary>
	''' The second argument picks the key group: 0 here, 1 for cmdShiftF, 2 for cmdCtrlF and 4 for
	''' cmdAltF. These match the modifier values worked out in frmSale_KeyDown.
	''' </summary>
	Private Sub cmdF_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdF.Click
		Dim Index As Short = cmdF.GetIndex(eventSender)
		cmdClickKeyBoard(Index, 0)
	End Sub
	
	Private Sub cmdModify_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdModify.Click
		Dim Selected As Integer
		Dim Status As Boolean
		Dim InternalRef As Double
		
		Dim SOperation As GSale.GSOperation
		SOperation = New GSale.GSOperation
		
		'Get the internal ref. of the current line item
		Selected = TDBGridSale.Bookmark
		InternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.StringToDouble(TDBGridSale.Columns.Item(0).CellValue(Selected))
		
		Status = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindSOperation(InternalRef, SOperation)
		
		If Status = True Then
			' Modify works by deleting the line and reloading its codes and quantity, so the user
			' can re-enter it.
			DeleteSale(SOperation, True)
			UpdateTicketCompanyCode(SOperation.TicketCompanyCode.Value, True)
			UpdatePriceGroupCode(SOperation.PriceGroupCode.Value, True)
			' Str puts a leading space before positive numbers and Trim removes it. Example:
			' ticket code "AD" with usage 2 gives "AD2".
			UpdateTicketCode((SOperation.TicketCode.Value & Trim(Str(SOperation.Usage))), True, True)
			GGlobal.SOperation.Quantity = SOperation.Quantity
			mskQuantity.Text = CStr(GGlobal.SOperation.Quantity)
			cmdModify.Enabled = False
			cmdDelete.Enabled = False

			UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(mskQuantity)
		End If
	End Sub
	
	Private Sub cmdModify_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdModify.Enter
		SetEnabledTape(True)
	End Sub
	
	Private Sub cmdShiftF_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdShiftF.Click
		Dim Index As Short = cmdShiftF.GetIndex(eventSender)
		cmdClickKeyBoard(Index, 1)
	End Sub
	
	Private Sub cmdTempoSki_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTempoSki.Click
		
		GGlobal.SMTemposki.DebitOrCreditTemposki(DefInstance, GGlobal.SOperation, TotalAmount)
		
		SetFocusOperationType()
	End Sub
	
	''' <summary>
	''' Locks the form for consultation: input frames and action buttons are disabled, and the
	''' report menu depends on the cashier's "SSReport" right.
	''' </summary>
	Private Sub LockControlConsult()
		fraTransaction.Enabled = False
		fraKeyboard.Enabled = False
		
		cmdMagneticCard.Enabled = False
		cmdTempoSki.Enabled = False
		cmdFidelity.Enabled = False
		cmdOrder.Enabled = False
		
		cmdFamily.Enabled = False
		
		mnuSupport.Enabled = False
		mnuAutoControl.Enabled = False
		mnuAutoPrint.Visible = False
		mnuReport.Enabled = GGlobal.UI.Cashier.Allow("SSReport")
		
		' Every tape is disabled first, and then only the listed ones are enabled again.
		GGlobal.MTape.SetAllEnabled(False)
		
		GGlobal.MTape.SetEnabled(0, "Invoicing", True) 'This is for not setting focus to any tape
		GGlobal.MTape.SetEnabled(0, "Grid", True) 'This is for not setting focus to any tape
		
		GGlobal.MTape.SetEnabled(0, "Invoicing", True)
		GGlobal.MTape.SetEnabled(0, "Calc", True)
		GGlobal.MTape.SetEnabled(0, "Detail", True)
	End Sub
	
	Private Sub frmSale_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		' Integer division by &H10000 keeps the modifier bits: 1 for Shift, 2 for Ctrl, 4 for Alt.
		' Example: Ctrl+F3 has KeyData &H20072, which gives 2.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Tape As GTape
		
		Tape = New GTape
		
		If q = True Then Exit Sub
		q = True
		
		' Handlers called below may set this flag, and it is checked at the end to run
		' CheckDongle.
		bCheckDongleNoPrint = False
		
		If GGlobal.MTape.FindTape(CShort(KeyCode), CShort(Shift), Tape) = True Then
			Select Case Tape.Typ
				Case GTape.ETape.ETTicket, GTape.ETape.ETPriceGroup
					ClickKeyBoard(Tape)
					eventArgs.Handled = True
				Case GTape.ETape.ETPayment
					' When a GCombo has focus, a payment key jumps past the paging checks and
					' stays unhandled, so the combo still receives it.
					If Me.ActiveControl.GetType() Is GetType(GXCombo.GCombo) Then
						GoTo Label3
					Else
						'Type of payment = Tape->Allocation
						GGlobal.SOperation.PaymentTypeCode.Value = Tape.Allocation
						' A credit note stays a credit note; otherwise the type becomes Cash only
						' when AllowPaymentOperation is True.
						If GGlobal.SOperation.OperationType = GSale.GDeclaration.EOperation.CreditNote Then
							UpdateOperationType(GSale.GDeclaration.EOperation.CreditNote, True)
						Else
							If (AllowPaymentOperation = True) Then
								UpdateOperationType(GSale.GDeclaration.EOperation.Cash, True)
							End If
						End If
						eventArgs.Handled = True
					End If
				Case GTape.ETape.ETTape
					TapeProcess(Tape.Allocation)
					eventArgs.Handled = True
			End Select
		End If 
		' PageUp and PageDown with no modifier scroll the grid, even after a tape has matched the
		' key.
		If (KeyCode = Windows.Forms.Keys.PageUp) And (Shift = 0) Then TDBGridSale.ScrollGrid(0, - 1)
		If (KeyCode = Windows.Forms.Keys.PageDown) And (Shift = 0) Then TDBGridSale.ScrollGrid(0, 1)
		
Label3: 
		If bCheckDongleNoPrint Then CheckDongle()
		' Clearing the guard lets the next key event through.
		q = False
	End Sub
	
End Class
