' Routes one command string from the sale screen to its action. The actions cover the selected
' tape row (detail, receipt, invoice, cancel, contract customer, more info, duplicate, client),
' changes to the current operation type, Escape, and layout toggles. Row actions read TDBGridSale
' at its Bookmark: column 0 is the operation reference passed to FindSOperation or frmDetail,
' column 1 is the transaction code, and column 2 is the operation type. GGlobal.SOperation is the
' operation being entered, and several cases refuse to act on its own transaction. A string that
' matches no case does nothing.
Option Strict Off
Option Explicit On
Imports GSale
Partial Friend Class frmSale
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Allocation is compared against literal command names and is never assigned here.
	''' </summary>
	Sub TapeProcess(ByRef Allocation As String)
		Dim OperationOK As Boolean
		Dim Index As Integer
		Dim ClientCode As Double
		' SOperation and LastSOperation are scratch records that the lookup calls
		' (FindLastOperation, FindSOperation, FindFirst/NextSOperationFromTransaction) fill within
		' whichever case runs.
		Dim SOperation As New GSale.GSOperation
		Dim PriceGroup As New GData.GPriceGroup
		Dim SMessage As New GBasic.GBString
		' Reused only as the continue flag of the cursor walk in the CancelTransaction case.
		Dim FirstSOperation As Boolean
		Dim TransactionCode As Integer
		Dim SOperationType As GSale.GDeclaration.EOperation
		Dim KeyEchap As Boolean
		Dim CurPos As Integer
		Dim LastSOperation As New GSale.GSOperation

		FirstSOperation = True
		OperationOK = True
		
		Select Case Allocation
			Case "BarCodeTemposki"
				' Credits a Temposki barcode against the current operation and TotalAmount, then
				' returns focus to the operation type.
				GGlobal.SMTemposki.CreditTemposkiBarCode(DefInstance, GGlobal.SOperation, TotalAmount)
				SetFocusOperationType()
			Case "Detail"
				Index = TDBGridSale.Bookmark
				SOperationType = CInt(TDBGridSale.Columns.Item(2).CellValue(Index))
				' The detail dialog opens only for initial, main, link, payment and repayment
				' rows; any other row type is ignored without a message.
				If (SOperationType = GSale.GDeclaration.EOperation.VenteInit Or UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsMainOperation(SOperationType) Or UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsLinkOperation(SOperationType) Or SOperationType = GSale.GDeclaration.EOperation.Payment Or SOperationType = GSale.GDeclaration.EOperation.Repayment) Then
					ColorGrid = False
					Dim DetailForm As New frmDetail
					DetailForm.InternalRef = TDBGridSale.Columns.Item(0).CellText(Index)
					DetailForm.ShowDialog()
					' A form shown with ShowDialog is not disposed when it closes, so it is
					' disposed here before the tape is repainted.
					DetailForm.Dispose()
					Refresh()
					UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(mskQuantity)
				End If
			Case "Receipt"
				' Receipts can be edited only in sale mode; any other mode gets message 110.
				If GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale Then
					Index = TDBGridSale.Bookmark
					' Only the VenteInit row of a transaction identifies it, so selecting any
					' other row does nothing.
					If TDBGridSale.Columns.Item(2).CellValue(Index) = GSale.GDeclaration.EOperation.VenteInit Then
						TransactionCode = CInt(TDBGridSale.Columns.Item(1).CellText(Index))
						' The transaction still being entered is refused with a warning; only
						' earlier transactions go on to the question box.
						If TransactionCode = GGlobal.SOperation.TransactionCode Then
							GUI.GMessageBox.Exclamation(GGlobal.MMessage.FindMessage(1, 62), GGlobal.MMessage.FindMessage(1, 61))
						Else
							If GUI.GMessageBox.Question(GGlobal.MMessage.FindMessage(1, 81), GGlobal.MMessage.FindMessage(1, 82) & " " & Trim(Str(TransactionCode)), MsgBoxStyle.OkOnly) = MsgBoxResult.Yes Then
								' EditReceipt runs only when the question box returns Yes, and on
								' failure the text of GD.Error.message is shown.
								OperationOK = GGlobal.MGUISale.EditReceipt(TransactionCode)
								If Not OperationOK Then
									GUI.GMessageBox.Exclamation(UpgradeSupport.GDataGDGlobal_definst.GD.Error.message.Message, GGlobal.MMessage.FindMessage(1, 61))
								End If
							End If

						End If
						' Focus returns to the operation type for any VenteInit row, whether or
						' not a receipt was edited.
						SetFocusOperationType()
					End If
				Else
					GUI.GMessageBox.Exclamation(GGlobal.MMessage.FindMessage(1, 110), GGlobal.MMessage.FindMessage(1, 61))
				End If
			Case "Invoicing"
				Index = TDBGridSale.Bookmark
				If TDBGridSale.Columns.Item(2).CellValue(Index) = GSale.GDeclaration.EOperation.VenteInit Then
					TransactionCode = CInt(TDBGridSale.Columns(1).CellText(Index))
					If TransactionCode = GGlobal.SOperation.TransactionCode Then
						GUI.GMessageBox.Exclamation(GGlobal.MMessage.FindMessage(1, 93), GGlobal.MMessage.FindMessage(1, 94))
					Else
						If GUI.GMessageBox.Question(GGlobal.MMessage.FindMessage(1, 95), GGlobal.MMessage.FindMessage(1, 96) & " " & Trim(Str(TransactionCode)), MsgBoxStyle.OkOnly) = MsgBoxResult.Yes Then
							Cursor = Cursors.WaitCursor
							' InvoicingPrintDirect picks the destination: True sends to the
							' printer, False to the screen viewer. The wait cursor covers only
							' this call.
							OperationOK = EditTransactionInvoicing(TransactionCode, CInt(IIf(GGlobal.SConfig.InvoicingPrintDirect, GUI.GReportViewer.DestinationEnum.PrinterDest, GUI.GReportViewer.DestinationEnum.VideoDest)))
							Cursor = Cursors.Default
						End If
					End If
				End If
			Case "Sale"
				' In order entry the command alternates on the last recorded operation: after
				' VenteInit it switches to Credit_Magcard, after Credit_Magcard back to Vente, and
				' after any other type it changes nothing. Outside order entry it always selects
				' Vente.
				If IsOrderEntry Then
					OperationOK = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindLastOperation(SOperation)
					If SOperation.OperationType = GSale.GDeclaration.EOperation.VenteInit Then
						SOperationType = GSale.GDeclaration.EOperation.Credit_Magcard
						UpdateOperationType(SOperationType, True)
					ElseIf SOperation.OperationType = GSale.GDeclaration.EOperation.Credit_Magcard Then
						SOperationType = GSale.GDeclaration.EOperation.Vente
						UpdateOperationType(SOperationType, True)
					End If
				Else
					SOperationType = GSale.GDeclaration.EOperation.Vente
					UpdateOperationType(SOperationType, True)
				End If
			Case "CancelTransaction"
				If CashierCanCancel Then
					CurPos = TDBGridSale.Bookmark
					SOperationType = UpgradeSupport.GBasicGBGlobal_definst.GB.StringToInteger(TDBGridSale.Columns.Item(2).CellValue(CurPos))
					OperationOK = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindLastOperation(LastSOperation)
					' All three conditions must hold: the row is a VenteInit, its transaction is
					' not the open one, and the last recorded operation is a VenteInit. Example:
					' row of transaction 12, open transaction 15, nothing entered yet, so the
					' dialog proceeds.
					If SOperationType = GSale.GDeclaration.EOperation.VenteInit And Not GGlobal.SOperation.TransactionCode = CDbl(TDBGridSale.Columns.Item(1).CellText(CurPos)) And LastSOperation.OperationType = GSale.GDeclaration.EOperation.VenteInit Then
						If GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale Then
							' In sale mode every operation of the chosen transaction is walked. If
							' any is already a cancel operation, the search is ended and the Sub
							' returns before the dialog opens.
							FirstSOperation = UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.FindFirstSOperationFromTransaction(CInt(TDBGridSale.Columns.Item(1).CellText(CurPos)), False, SOperation)
							Do While FirstSOperation
								If UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsCancelOperation(SOperation.OperationType) Then
									UpgradeSupport.GSaleGSLGlobal_definst.GSL.EndFindSOperationFromTransaction()
									Exit Sub
								End If
								FirstSOperation = UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.FindNextSOperationFromTransaction(SOperation)
							Loop 
						End If
						Dim CancelTransactionForm As New frmCancelTransaction
						CancelTransactionForm.TransactionCode = CInt(TDBGridSale.Columns.Item(1).CellText(CurPos))
						CancelTransactionForm.ShowDialog()
						CancelTransactionForm.Dispose()
						Refresh()
						' After the dialog, the screen is put back in the mode of the current
						' operation's type.
						UpdateOperationType(GGlobal.SOperation.OperationType, True)
					End If
				End If
			Case "Cancel"
				TapeProcessCancel()
			Case "Payment"
				If AllowPaymentOperation Then
					UpdateOperationType(GSale.GDeclaration.EOperation.Payment, True)
				End If
			Case "ESC"
				' KeyEchap becomes True only when Escape finds nothing left to undo in a
				' Vente/Order transaction; only then is the form closed.
				KeyEchap = False
				Select Case GGlobal.SOperation.OperationType
					Case GSale.GDeclaration.EOperation.Vente, GSale.GDeclaration.EOperation.Order
						OperationOK = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindLastOperation(SOperation)
						If OperationOK Then
							' OrElse evaluates SMMagCard.TapeEchap only for a card-no-sale
							' reference. When the last operation is a magcard credit, or TapeEchap
							' returns True, the Sub exits and skips UpdateSOperationTransaction
							' below.
							If Not GGlobal.SMMagCard.IsCreditMagCard(SOperation) AndAlso (Not GGlobal.SMMagCard.IsCardNoSale(SOperation.InternalRef) OrElse Not GGlobal.SMMagCard.TapeEchap) Then
								' An enabled Add button means a line is still being typed, so
								' Escape only resets the entry for the current type.
								If cmdAdd.Enabled = True Then
									UpdateOperationType(GGlobal.SOperation.OperationType, True)
								Else
									If SOperation.OperationType = GSale.GDeclaration.EOperation.VenteInit Then
										' Or, not OrElse, so rental and client TapeEchap both run.
										' If either returns True, the order escape also runs and
										' any contract customer is cleared.
										If GGlobal.SMRental.TapeEchap Or GGlobal.SMClient.TapeEchap Then
											GGlobal.SMOrder.TapeEchap()
											If Not CStr(GGlobal.SOperation.ContractCustomerCode.Value) = "" Then
												UpdateContractCustomerCode("", True)
											End If
										Else
											If Not CStr(GGlobal.SOperation.ContractCustomerCode.Value) = "" Then
												UpdateContractCustomerCode("", True)
											Else
												' At a bare VenteInit with no rental, client or
												' contract customer to undo, Escape closes the form.
												KeyEchap = True
											End If
										End If
									ElseIf GGlobal.SConfig.Change And (GGlobal.SMRental.IsRentalAllowed Or GGlobal.SMClient.IsClientAllowed) And Not UpgradeSupport.GGCLientGGCGlobal_definst.GGC.Client Is Nothing And Not GGlobal.SMMagCard.IsCardInProgress And Not GGlobal.SMOrder.ModifyingOrder Then 
										GGlobal.SMRental.TapeEchap()
										GGlobal.SMOrder.TapeEchap()
										GGlobal.SMClient.TapeEchap()
										GGlobal.SMClient.RAZFamily()
									ElseIf Not OKAuFilDeLeau And GGlobal.SMMagCard.OKDeleteSale(SOperation.InternalRef) And GGlobal.SMSDControl.OKDeleteSale(SOperation) Then 
										OperationOK = DeleteSale(SOperation, False)
										' The last operation is read again after the delete; if
										' the transaction is back at its VenteInit, the contract
										' customer codes are cleared.
										OperationOK = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindLastOperation(SOperation)
										If OperationOK And SOperation.OperationType = GSale.GDeclaration.EOperation.VenteInit Then
											ContractCustomerCodes = Nothing
											UpdateContractCustomerCode("", True)
										End If
										' EscapeKey is set before UpdateOperationType so the type
										' switch runs knowing it follows an Escape.
										EscapeKey = True
										UpdateOperationType(SOperation.OperationType, True)
									End If
								End If
							Else
								Exit Sub
							End If
						End If
					Case GSale.GDeclaration.EOperation.Credit_Magcard, GSale.GDeclaration.EOperation.Credit_Ticket
						OperationOK = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindLastOperation(SOperation)
						If OperationOK Then
							If Not GGlobal.SMMagCard.IsCardNoSale(SOperation.InternalRef) OrElse Not GGlobal.SMMagCard.TapeEchap Then
								If cmdAdd.Enabled = True Then
									UpdateOperationType(GGlobal.SOperation.OperationType, True)
								ElseIf SOperation.OperationType = GSale.GDeclaration.EOperation.VenteInit Then 
									UpdateContractCustomerCode("", True)
								ElseIf Not OKAuFilDeLeau Or SOperation.OperationType = GSale.GDeclaration.EOperation.Credit_Ticket Then 
									OperationOK = DeleteSale(SOperation, False)
									EscapeKey = True
									UpdateOperationType(SOperation.OperationType, True)
								End If
							Else
								Exit Sub
							End If
						End If
					Case GSale.GDeclaration.EOperation.Payment
						' The first Escape restores the full amount and the next one undoes.
						' Example: total 50 and typed 20 gives text "50"; Str puts a leading space
						' before positives, which Trim removes.
						If UpgradeSupport.GBasicGBGlobal_definst.GB.IsDoubleNE(UpgradeSupport.GBasicGBGlobal_definst.GB.StringToDouble(mskAmountPay.Text), CurrencyTotalAmount) Then
							mskAmountPay.Text = Trim(Str(CurrencyTotalAmount))
						Else
							OperationOK = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindLastOperation(SOperation)
							If OperationOK Then
								' A Temposki debit as the last operation stops Escape here, again
								' skipping UpdateSOperationTransaction.
								If Not GGlobal.SMTemposki.IsDebitTemposki(SOperation) Then
									If SOperation.OperationType = GSale.GDeclaration.EOperation.Vente Or SOperation.OperationType = GSale.GDeclaration.EOperation.Order Then
										' Returning to Vente or Order happens only when
										' MaxQuantity is set; otherwise the type stays Payment.
										If MaxQuantity Then
											UpdateOperationType(SOperation.OperationType, True)
										End If
									ElseIf SOperation.OperationType = GSale.GDeclaration.EOperation.VenteInit Then 
										UpdateOperationType(GSale.GDeclaration.EOperation.Vente, True)
									Else
										' Any other last operation, such as an earlier payment
										' line, is deleted and the screen stays in Payment.
										OperationOK = DeleteSale(SOperation, False)
										If OperationOK Then
											UpdateOperationType(GSale.GDeclaration.EOperation.Payment, True)
										End If
									End If
								Else
									Exit Sub
								End If
							End If
						End If
					Case GSale.GDeclaration.EOperation.Repayment
						' Same two-step behaviour as Payment with the total negated. Example:
						' CurrencyTotalAmount -30 resets the text to "30".
						If UpgradeSupport.GBasicGBGlobal_definst.GB.IsDoubleNE(UpgradeSupport.GBasicGBGlobal_definst.GB.StringToDouble(mskAmountRePay.Text), CurrencyTotalAmount * -1) Then
							mskAmountRePay.Text = Trim(Str(CurrencyTotalAmount * -1))
						Else
							OperationOK = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindLastOperation(SOperation)
							If OperationOK Then
								' When the last operation is a cancel, the screen switches to its
								' type and nothing is deleted.
								If UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsCancelOperation(SOperation.OperationType) Then
									UpdateOperationType(SOperation.OperationType, True)
								ElseIf SOperation.OperationType = GSale.GDeclaration.EOperation.Vente Or SOperation.OperationType = GSale.GDeclaration.EOperation.Order Then 
									If MaxQuantity Then
										UpdateOperationType(SOperation.OperationType, True)
									End If
								ElseIf SOperation.OperationType = GSale.GDeclaration.EOperation.VenteInit Then 
									UpdateOperationType(GSale.GDeclaration.EOperation.Vente, True)
								Else
									' The deleted line's type chooses the mode to stay in; a type
									' other than Payment or Repayment leaves the mode unchanged.
									OperationOK = DeleteSale(SOperation, False)
									If OperationOK Then
										If SOperation.OperationType = GSale.GDeclaration.EOperation.Payment Then
											UpdateOperationType(GSale.GDeclaration.EOperation.Payment, True)
										ElseIf SOperation.OperationType = GSale.GDeclaration.EOperation.Repayment Then 
											UpdateOperationType(GSale.GDeclaration.EOperation.Repayment, True)
										End If
									End If
								End If
							End If
						End If
					' Escape does nothing for these types but still reaches
					' UpdateSOperationTransaction.
					Case GSale.GDeclaration.EOperation.Deposit
					Case GSale.GDeclaration.EOperation.Reservation
					Case GSale.GDeclaration.EOperation.VenteInit
					Case GSale.GDeclaration.EOperation.RepayVoucher
				End Select
				If KeyEchap Then
					Close()
				Else
					UpdateSOperationTransaction(True)
				End If
			Case "ENTER"
				If cmdAdd.Enabled = True Then
					' ENTER adds with the configured ChoiceSupport value, while CTRLENTER below
					' always passes True.
					AddSale(GGlobal.SConfig.ChoiceSupport)
				End If
			Case "CTRLENTER"
				If cmdAdd.Enabled = True Then
					AddSale(True)
				End If
			Case "Keyboard"
				' The grid shrinks by the keyboard frame's height when the frame is shown and
				' grows by the same amount when it is hidden, so the toggles must stay paired.
				DisplayKeyboard = Not DisplayKeyboard
				If DisplayKeyboard Then
					TDBGridSale.Height = TDBGridSale.Height - fraKeyboard.Height
					fraKeyboard.Visible = True
				Else
					TDBGridSale.Height = TDBGridSale.Height + fraKeyboard.Height
					fraKeyboard.Visible = False
				End If
			Case "Grid"
				UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(TDBGridSale)
			Case "StopPrint"
				StopPrint()
			Case "Calc"
				cmdCalculate.PerformClick()
			Case "LinkTicket"
				' A link ticket is added only when the current operation already has a ticket
				' code.
				If Not CStr(GGlobal.SOperation.TicketCode.Value) = "" Then
					AddNewLinkTicket(True, False)
				End If
			Case "GrpStd"
				' Loyalty pricing is stopped before the default price group is restored.
				GGlobal.SMClient.StopSaleWithLoyalty()
				UpdatePriceGroupCode(GGlobal.SConfig.DefaultPriceGroup, True)
			Case "DebVal"
				' The start validity date becomes tomorrow, and the masked field is rewritten to
				' match.
				GGlobal.SOperation.StartValidityDate.Value = CalculateTomorrowDate()
				mskStartValidityDate.Text = GGlobal.SOperation.StartValidityDate.DateFormatString()
			Case "CopyAllVoucherIntoSale"
				' The target sale type is taken from the current voucher type before the copy
				' runs.
				SOperationType = UpgradeSupport.GSaleGSLGlobal_definst.GSL.VoucherToSaleOperation(GGlobal.SOperation.OperationType)
				OperationOK = UpgradeSupport.GSaleGSLGlobal_definst.GSL.CopyAllVoucherIntoSOperation(GGlobal.SOperation, CashierCanCancel)
				UpdateOperationType(SOperationType, True)
				UpdateSOperationTransaction(True)
				UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(TDBGridSale)
			Case "ContractCustomer"
				Index = TDBGridSale.Bookmark
				If TDBGridSale.Columns.Item(2).CellValue(Index) = GSale.GDeclaration.EOperation.VenteInit Then
					TransactionCode = CInt(TDBGridSale.Columns.Item(1).CellText(Index))
					If TransactionCode = GGlobal.SOperation.TransactionCode Then
						GUI.GMessageBox.Exclamation(GGlobal.MMessage.FindMessage(1, 90), GGlobal.MMessage.FindMessage(1, 91))
					Else
						Dim ChangeForm As New frmChange
						' OKUpdatePriceGroup starts True when the first operation has a contract
						' customer code.
						OperationOK = UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.FindFirstSOperationFromTransaction(TransactionCode, False, SOperation)
						If Not CStr(SOperation.ContractCustomerCode.Value) = "" Then
							ChangeForm.OKUpdatePriceGroup = True
						End If
						While OperationOK
							' It turns False if any Payment or Repayment with a contract customer
							' code uses a payment type other than the configured term payment.
							If Not CStr(SOperation.ContractCustomerCode.Value) = "" AndAlso ((SOperation.OperationType = GSale.GDeclaration.EOperation.Payment Or SOperation.OperationType = GSale.GDeclaration.EOperation.Repayment) And Not CStr(SOperation.PaymentTypeCode.Value) = UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.TermPayment_Code.Value) Then
								ChangeForm.OKUpdatePriceGroup = False
							End If
							OperationOK = UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.FindNextSOperationFromTransaction(SOperation)
						End While
						' The test uses SOperation as it stands after the walk, not the first
						' operation read.
						If Not CStr(SOperation.ContractCustomerCode.Value) = "" Then
							ChangeForm.TransactionCode = SOperation.TransactionCode
							With ChangeForm
								.ContractCustomerCode.Value = SOperation.ContractCustomerCode.Value
								.Voucher.Value = SOperation.Voucher.Value
								.ShowDialog()
							End With
							Refresh()
							RefreshDatabaseSale(Nothing)
							' The grid is rebuilt only when the dialog reports a successful price
							' group update; the database refresh happens either way.
							If ChangeForm.PriceGroupWasUpdatedWithSuccess Then
								UpdateGrid(True)
							End If
							ChangeForm.Dispose()
						End If
					End If
					SetFocusOperationType()
				End If
			Case "MoreInfo"
				CurPos = TDBGridSale.Bookmark
				SOperationType = UpgradeSupport.GBasicGBGlobal_definst.GB.StringToInteger(TDBGridSale.Columns.Item(2).CellValue(CurPos))
				' Payment and repayment rows get payment details and main or link rows get general
				' details; other types do nothing, and a lookup that fails exits.
				If SOperationType = GSale.GDeclaration.EOperation.Payment Or SOperationType = GSale.GDeclaration.EOperation.Repayment Then
					ClientCode = UpgradeSupport.GBasicGBGlobal_definst.GB.StringToDouble(TDBGridSale.Columns.Item(0).CellValue(CurPos))
					OperationOK = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindSOperation(ClientCode, SOperation)
					If Not OperationOK Then
						Exit Sub
					End If
					UpdatePaymentMoreInfo(SOperation)
				ElseIf UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsMainOperation(SOperationType) Or UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsLinkOperation(SOperationType) Then 
					ClientCode = UpgradeSupport.GBasicGBGlobal_definst.GB.StringToDouble(TDBGridSale.Columns.Item(0).CellValue(CurPos))
					OperationOK = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindSOperation(ClientCode, SOperation)
					If Not OperationOK Then
						Exit Sub
					End If
					UpdateMoreInfo(SOperation)
				End If
			Case "ViewTicket"
				ViewTicket()
			Case "OpenClient"
				' OpenByBadge is called with False for OpenClient, and with True for DisplayClient
				' after EnabledClient allows it.
				OperationOK = GGlobal.SMClient.OpenByBadge(GGlobal.SOperation.CompanyCode, False)

			Case "DisplayClient"
				If GGlobal.SMClient.EnabledClient(GGlobal.SOperation, Nothing, Nothing) Then
					OperationOK = GGlobal.SMClient.OpenByBadge(GGlobal.SOperation.CompanyCode, True)
				End If
			Case "NewClient"
				If GGlobal.SMClient.EnabledClient(GGlobal.SOperation, Nothing, Nothing) Then
					OperationOK = GGlobal.SMClient.ShowClient(DefInstance, GGlobal.UI.CompanyCode, GGCLient.GDeclaration.ECallMode.UserMode, False, 0)
				End If
			Case "CreateMultiCards"
				If GGlobal.SMClient.EnabledClient(GGlobal.SOperation, Nothing, Nothing) Then
					GGlobal.SMClient.ShowCreateMultiCards()
				End If
			Case "Duplicate"
				' Duplicates need the menu item enabled and sale mode; outside sale mode message
				' 132 is shown.
				If mnuDuplicate.Enabled Then
					If GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale Then
						CurPos = TDBGridSale.Bookmark
						ClientCode = UpgradeSupport.GBasicGBGlobal_definst.GB.StringToDouble(TDBGridSale.Columns.Item(0).CellValue(CurPos))
						Dim IOperation As New GSale.GSOperation

						OperationOK = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindSOperation(ClientCode, IOperation)
						SOperationType = IOperation.OperationType
						Select Case SOperationType
							Case GSale.GDeclaration.EOperation.Vente, GSale.GDeclaration.EOperation.Order
								' Only operations printed at least once qualify, and the form and
								' count chosen in frmDuplicate are passed on to EditDuplicate.
								If IOperation.NumberOfPrinted > 0 Then
									Dim FrmNewPrint As Integer
									Dim NumberNewPrint As Integer
									If frmDuplicate.ShowMe(IOperation, FrmNewPrint, NumberNewPrint) = True Then
										Refresh()
										GGlobal.MGUISale.EditDuplicate(IOperation, FrmNewPrint, NumberNewPrint)
									End If
								End If
							Case GSale.GDeclaration.EOperation.RepayVoucher, GSale.GDeclaration.EOperation.SaleVoucher
								If IOperation.NumberOfPrinted > 0 Then
									Dim FrmNewPrint As Integer
									Dim NumberNewPrint As Integer
									If frmDuplicate.ShowMe(IOperation, FrmNewPrint, NumberNewPrint) = True Then
										Refresh()
										GGlobal.MGUISale.EditDuplicate(IOperation, FrmNewPrint, NumberNewPrint)
									End If
								End If
						End Select
					Else
						MsgBox(GGlobal.MMessage.FindMessage(1, 132))
					End If
				End If
			Case "OpenCurrentClient"
				CurPos = TDBGridSale.Bookmark
				ClientCode = UpgradeSupport.GBasicGBGlobal_definst.GB.StringToDouble(TDBGridSale.Columns.Item(0).CellValue(CurPos))
				OperationOK = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindSOperation(ClientCode, SOperation)
				' The client opens only when the row's operation carries a client code and
				' EnabledClient accepts that company and code.
				If Not CStr(SOperation.ClientCode.Value) = "" Then
					If GGlobal.SMClient.EnabledClient(GGlobal.SOperation, SOperation.ClientCompanyCode.Value, SOperation.ClientCode.Value) Then
						GGlobal.SMClient.OpenClient(SOperation.ClientCompanyCode, SOperation.ClientCode)
					End If
				End If
		End Select

	End Sub
End Class
