' Handles four jobs for the sale form: cancelling the sale line selected in the grid, printing an
' invoice for a whole transaction, setting the form up when it loads, and one-time work on
' activation and colouring. TapeProcessCancel reads the selected grid row and checks that it fits
' the last operation. It then cancels the line inside a database transaction and reloads the
' form's transaction, client, contract customer and operation type. EditTransactionInvoicing scans
' the transaction's operations to choose where the invoice address comes from, gives the first
' operation an invoice number if it has none, and passes everything to MGUISale.EditInvoicing.
' frmSale_Load sets flags, title, keyboard, company combo and report header, and then calls
' SaleActivated.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports GUI.GUIMDIParentMDI
Imports GUI
Imports GUI.GUIApplication
Imports GBasic
Imports GBasic.GBDate
Imports GBasic.GBString
Imports GBasic.GBErreur
Imports GBasic.GBLanguage
Imports GSale.GSLGlobal
Imports GSale.GSOperation
Imports GData.GDGlobal
Imports GData.SConfigFactory
Imports GSale.GDeclaration

Partial Friend Class frmSale
	Inherits System.Windows.Forms.Form

	Public WithEvents TDBGridSale As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Public WithEvents lblRepayCurrency As System.Windows.Forms.Label
	Public WithEvents fraRepayCurrency As System.Windows.Forms.GroupBox
	''' <summary>
	''' These control arrays hold the plain, Ctrl, Shift and Alt function-key buttons; frmSale_Load
	''' passes them to MTape.LoadKeyboard and then to MTape.FormatKeyboard.
	''' </summary>
	Public WithEvents cmdAltF As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents cmdCtrlF As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents cmdF As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents cmdShiftF As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents lblTapesF As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents mnuCashDeskControl As System.Windows.Forms.MenuItem
	Public WithEvents mnuCashDeskStop As System.Windows.Forms.MenuItem
	Public WithEvents mnuReportStockSendCashDesk As System.Windows.Forms.MenuItem
	Public WithEvents mnuReportStockSendCashState As System.Windows.Forms.MenuItem
	Public WithEvents mnuSearchClient As System.Windows.Forms.MenuItem
	Public WithEvents mnuViewSupport As System.Windows.Forms.MenuItem

	''' <summary>
	''' Cancels the grid's selected operation, or, when no line is selected, changes the current
	''' operation type. Nothing happens while the current operation has an order code.
	''' </summary>
	Private Sub TapeProcessCancel()

		Dim Cancel, InsertOKInDB, bModif As Boolean
		Dim ScpR As Integer
		Dim SOperationTmp As GSale.GSOperation
		Dim OK As Boolean
		Dim NewPriceGroupCode As GBString
		Dim SOperationCancel As GSale.GSOperation

		' Created up front because FindSOperation fills this object, and CancelSOperation and the
		' client checks read it afterwards.
		SOperationCancel = New GSale.GSOperation

		If SOperation.OrderCode.Value = "" Then

			' A cashier who cannot cancel may go on only with the "SSCancelByCard" right. Cancel
			' then stays False, so only the not-printed correction path further down can cancel
			' anything.
			Cancel = CashierCanCancel()

			If Not Cancel Then
				If Not UI.Cashier.Allow("SSCancelByCard") Then Exit Sub
			End If

			InsertOKInDB = False

			' A line is picked only when the grid has focus; otherwise InsertOKInDB stays False
			' and the operation-type branch at the end runs.
			If Me.ActiveControl Is TDBGridSale Then

				ScpR = TDBGridSale.Bookmark

				SOperationTmp = New GSale.GSOperation

				' Column 2 of the row holds the operation type and column 0 the operation number
				' used to reload the operation.
				Dim OperationType As GSale.GDeclaration.EOperation = GBasicGBGlobal_definst.GB.StringToInteger(CStr(TDBGridSale.Columns(2).CellValue(ScpR)))
				Dim OperationNumber As Double = GBasicGBGlobal_definst.GB.StringToDouble(CStr(TDBGridSale.Columns(0).CellValue(ScpR)))

				' Only sale or voucher lines are candidates, and a line that is itself a
				' cancellation is never cancelled again.
				If (GSaleGSLGlobal_definst.GSL.IsSaleOperation(OperationType) Or GSaleGSLGlobal_definst.GSL.IsVoucherOperation(OperationType)) And (Not GSaleGSLGlobal_definst.GSL.IsCancelOperation(OperationType)) Then
					OK = GSaleGSLGlobal_definst.GSL.FindLastOperation(SOperationTmp)
					' Before anything is sold in a new transaction, its header stands for the payment
					' (Cash) that closed the transaction before.
					If SOperationTmp.OperationType = GSale.GDeclaration.EOperation.VenteInit Then SOperationTmp.OperationType = GSale.GDeclaration.EOperation.Cash

					' A sale line fits after a Cash, sale or voucher last operation, while a
					' voucher line fits only after Cash or a voucher. Example: last operation
					' SaleVoucher and selected Sale gives True; last operation Sale and selected
					' SaleVoucher gives False.
					Select Case OperationType
						Case GSale.GDeclaration.EOperation.Sale, GSale.GDeclaration.EOperation.DepositSale
							InsertOKInDB = (SOperationTmp.OperationType = GSale.GDeclaration.EOperation.Cash Or GSaleGSLGlobal_definst.GSL.IsSaleOperation(SOperationTmp.OperationType) Or GSaleGSLGlobal_definst.GSL.IsVoucherOperation(SOperationTmp.OperationType))
						Case GSale.GDeclaration.EOperation.SaleVoucher, GSale.GDeclaration.EOperation.DepositVoucher
							InsertOKInDB = (SOperationTmp.OperationType = GSale.GDeclaration.EOperation.Cash Or GSaleGSLGlobal_definst.GSL.IsVoucherOperation(SOperationTmp.OperationType))
					End Select

					If InsertOKInDB Then
						' The operation is reloaded by number and refused if it is not found or
						' belongs to an order.
						OK = GSaleGSLGlobal_definst.GSL.FindSOperation(OperationNumber, SOperationCancel)
						InsertOKInDB = (OK And SOperationCancel.OrderCode.Value = "")
					End If

					If InsertOKInDB Then

						' In the middle of a transaction, the selected line must carry the same
						' contract customer and voucher as the last operation.
						If SOperationTmp.OperationType <> GSale.GDeclaration.EOperation.Cash Then
							If SOperationTmp.ContractCustomerCode.Value <> SOperationCancel.ContractCustomerCode.Value Or SOperationTmp.Voucher.Value <> SOperationCancel.Voucher.Value Then
								InsertOKInDB = False
							End If
						Else
							' After a closing Cash, the form takes on the line's contract customer
							' and voucher instead of refusing the line.
							If SOperationTmp.ContractCustomerCode.Value <> SOperationCancel.ContractCustomerCode.Value Or SOperationTmp.Voucher.Value <> SOperationCancel.Voucher.Value Then

								UpdateContractCustomerCode(SOperationCancel.ContractCustomerCode.Value, True)
								Me.mskVoucher.Text = SOperationCancel.Voucher.Value
							End If

							' The current operation type must then belong to the same sale or
							' voucher family as the selected line.
							Select Case OperationType
								Case GSale.GDeclaration.EOperation.Sale, GSale.GDeclaration.EOperation.DepositSale
									InsertOKInDB = GSaleGSLGlobal_definst.GSL.IsSaleOperation(GGlobal.SOperation.OperationType)
								Case GSale.GDeclaration.EOperation.SaleVoucher, GSale.GDeclaration.EOperation.DepositVoucher
									InsertOKInDB = GSaleGSLGlobal_definst.GSL.IsVoucherOperation(GGlobal.SOperation.OperationType)
							End Select

						End If

					End If
				End If

			End If

			If InsertOKInDB Then
				NewPriceGroupCode = New GBString
				' When CancelDateOK rejects the operation date, a message is shown, focus returns
				' to the quantity field and nothing is cancelled.
				If MGUISale.CancelDateOK(SOperationCancel.OperationDate.Value) Then

					' The current price group is kept here and written back after
					' UpdateSOperationTransaction has refreshed the transaction state.
					NewPriceGroupCode.Value = SOperation.PriceGroupCode.Value

					bModif = False
					' The not-printed correction is offered only for a positive-quantity Sale or
					' DepositSale whose NumberOfPrinted is not -2 and which CheckNotPrinted
					' accepts.
					If (SOperationCancel.OperationType = GSale.GDeclaration.EOperation.Sale Or SOperationCancel.OperationType = GSale.GDeclaration.EOperation.DepositSale) And SOperationCancel.Quantity > 0 And Not SOperationCancel.NumberOfPrinted = -2 Then
						If MGUISale.CheckNotPrinted(SOperationCancel) Then
							Dim MsgStyle As MsgBoxStyle = MsgBoxStyle.YesNo Or MsgBoxStyle.Question
							' When the cashier may cancel anyway, No becomes the default button,
							' so Enter leads to an ordinary cancel; otherwise Yes stays the
							' default.
							If Cancel Then
								MsgStyle = MsgStyle Or MsgBoxStyle.DefaultButton2
							End If
							If MsgBox(MMessage.FindMessage(1, 126), MsgStyle, MMessage.FindMessage(1, 125)) = MsgBoxResult.Yes Then
								bModif = True
							End If
						End If
					End If
					If Cancel Or bModif Then    'IL NE FAUT PAS CHANGER LA LIGNE CI-DESSOUS SINON IL FAUT REVOIR LA ROUTINE D'IMPRESSION MGUI.SaleProcessTicket
						' The cancel's result goes into EndTransaction, and EndTransaction's
						' return value becomes OK. The mode is ECancelNotPrinted when the
						' correction was chosen and ECancelOpe otherwise.
						OK = MDB.BeginTransaction
						OK = MGUISale.CancelSOperation(SOperationCancel, IIf(bModif, GMGUISale.ECancelSOperationMode.ECancelNotPrinted, GMGUISale.ECancelSOperationMode.ECancelOpe), False)
						OK = MDB.EndTransaction(OK)

						' All operations are edited again only for an ordinary cancel and only
						' when OKAuFilDeLeau agrees; the transaction is reloaded from the database
						' either way.
						If OKAuFilDeLeau() And Not bModif Then EditAllOperations(SOperation.TransactionCode)
						MGUISale.CancelAllTransactionFromDB(GGlobal.SOperation.TransactionCode)

						' The client in memory is replaced only when its code or company differs
						' from the current operation's client. If the lookup fails, the client is
						' left as Nothing.
						If GGlobal.SOperation.ClientCode.Value <> "" Then
							Dim UpdateClientInMemory As Boolean = True

							If Not GGCLientGGCGlobal_definst.GGC.Client Is Nothing Then
								If GGCLientGGCGlobal_definst.GGC.Client.Code.Value = GGlobal.SOperation.ClientCode.Value And GGCLientGGCGlobal_definst.GGC.Client.CompanyCode.Value = GGlobal.SOperation.ClientCompanyCode.Value Then
									UpdateClientInMemory = False
								End If
							End If
							If UpdateClientInMemory Then
								SMClient.TapeEchap()
								GGCLientGGCGlobal_definst.GGC.Client = New GGCLient.GClient
								If Not GGCLientGGCGlobal_definst.GGC.FindClient(GGlobal.SOperation.ClientCompanyCode, GGlobal.SOperation.ClientCode, GGCLientGGCGlobal_definst.GGC.Client) Then
									GGCLientGGCGlobal_definst.GGC.Client = Nothing
								End If
							End If
						End If
						' Refreshes the form from the reloaded transaction, then restores the
						' saved price group and re-applies the contract customer and operation
						' type.
						UpdateSOperationTransaction(True)
						GGlobal.SOperation.PriceGroupCode.Value = NewPriceGroupCode.Value
						UpdateContractCustomerCode(GGlobal.SOperation.ContractCustomerCode.Value, True)
						UpdateOperationType(GGlobal.SOperation.OperationType, True)
					End If
					' Once the date check passes, the routine ends here whether or not anything
					' was cancelled.
					Exit Sub
				Else
					MsgBox(MessCTime, MsgBoxStyle.OkOnly, MessCTimeTitle)
					GUIGUIGlobal_definst.GU.SetFocus(mskQuantity)
					Exit Sub
				End If
			Else
				' With no line chosen, a cashier with cancel rights changes the type. During order
				' entry, Cash leads to CreditDispatch and CreditDispatch leads to SaleStock, and
				' any other last type changes nothing. Outside order entry the type becomes
				' SaleStock.
				If Cancel Then
					If IsOrderEntry() Then
						Dim LastOperation As New GSale.GSOperation
						OK = GSaleGSLGlobal_definst.GSL.FindLastOperation(LastOperation)

						If LastOperation.OperationType = GSale.GDeclaration.EOperation.Cash Then

							UpdateOperationType(GSale.GDeclaration.EOperation.CreditDispatch, True)
							Exit Sub

						ElseIf LastOperation.OperationType = GSale.GDeclaration.EOperation.CreditDispatch Then
							UpdateOperationType(GSale.GDeclaration.EOperation.SaleStock, True)
							Exit Sub
						End If
					Else
						UpdateOperationType(GSale.GDeclaration.EOperation.SaleStock, True)
					End If
				End If
			End If
		End If
	End Sub


	''' <summary>
	''' Prints or shows the invoice for a transaction and returns True only when every step,
	''' including the dialogs, succeeded.
	''' </summary>
	Public Function EditTransactionInvoicing(ByRef TransactionCode As Integer, ByRef destination As GUI.GReportViewer.DestinationEnum) As Boolean

		Dim OK As Boolean
		Dim SOperation, SOperationn As GSale.GSOperation
		Dim ContractCustomer As GData.GContractCustomer
		Dim NumberTicket As Integer
		Dim SClient As GSClient
		Dim ClientCode As GBString
		Dim bFound As Boolean
		Dim ClientCodes As GCollectionString
		Dim ClientCodeItem As String

		SOperation = New GSale.GSOperation
		SOperationn = New GSale.GSOperation
		ContractCustomer = New GData.GContractCustomer

		SClient = New GSClient

		ClientCode = New GBString
		ClientCodes = New GCollectionString

		' A code below 1 gives False. Asking for the printer with no printer installed shows a
		' message and returns the function's default False.
		If TransactionCode < 1 Then
			EditTransactionInvoicing = False
			Exit Function
		ElseIf Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 And destination = GReportViewer.DestinationEnum.Printer Then
			MsgBox(MMessage.FindMessage(12, 55), MsgBoxStyle.Exclamation, MMessage.FindMessage(1, 94))
			Exit Function
		End If

		' The first operation is kept in SOperation; its contract customer, company and invoice
		' number drive the rest.
		OK = GSaleGSLGlobal_definst.GSL.SCashState.FindFirstSOperationFromTransaction(TransactionCode, False, SOperation)

		bFound = OK

		' Collects each distinct non-empty client code from the operations read by
		' FindNextSOperationFromTransaction, using the code as both key and value.
		Do While bFound

			bFound = GSaleGSLGlobal_definst.GSL.SCashState.FindNextSOperationFromTransaction(SOperationn)

			If Not SOperationn.ClientCode.Value = "" Then
				ClientCode = New GBString
				ClientCode.Value = SOperationn.ClientCode.Value
				ClientCodeItem = ClientCode.Value
				If Not ClientCodes.ExistItem(ClientCodeItem) Then
					ClientCodes.Add(ClientCode.Value, ClientCodeItem, Nothing, Nothing)
				End If
			End If

		Loop

		If Not OK Then
			EditTransactionInvoicing = False
			Exit Function
		End If

		Dim bFoundContractCustomer As Boolean = False
		Dim bFoundClient As Boolean = False

		' The invoice address comes from the contract customer, from a choice dialog when several
		' client codes were found, or from the client or rental data for the transaction.
		If SOperation.ContractCustomerCode.Value <> "" Then

			OK = GDataGDGlobal_definst.GD.FindContractCustomer(SOperation.CompanyCode, SOperation.ContractCustomerCode, ContractCustomer)

			SClient.CustomerCode.Value = ContractCustomer.Code.Value
			SClient.CustomerType.Value = ContractCustomer.CustomerType.Value
			SClient.CustomerName.Value = ContractCustomer.Name.Value

			bFoundContractCustomer = True

			' A client or rental record with a post code takes over from the contract customer. A
			' "NOINS" contract customer type sends the cashier to the capture dialog instead.
			If SMClient.InitClient(TransactionCode, SClient) Or SMRental.InitClient(TransactionCode, SClient) Then
				If SClient.PostCode.Value <> "" Then
					bFoundContractCustomer = False
				End If
			ElseIf ContractCustomer.CustomerType.Value = "NOINS" Then
				bFoundContractCustomer = False
				bFoundClient = True
			End If

		ElseIf ClientCodes.Count > 1 Then

			' Cancelling the choice sets OK to False, which stops both numbering and printing.
			Dim frmChoiceClient As GUISale.frmChoiceClient

			frmChoiceClient = New GUISale.frmChoiceClient

			frmChoiceClient.Clients = ClientCodes

			frmChoiceClient.ShowDialog()

			Me.Refresh()

			If frmChoiceClient.Cancel Then
				OK = False
			Else
				SClient.Name.Value = frmChoiceClient.ChoicedClient.Name.Value
				SClient.Address1.Value = frmChoiceClient.ChoicedClient.Address1.Value
				SClient.Address2.Value = frmChoiceClient.ChoicedClient.Address2.Value
				SClient.Address3.Value = frmChoiceClient.ChoicedClient.Address3.Value
				SClient.PostCode.Value = frmChoiceClient.ChoicedClient.PostCode.Value
				SClient.Town.Value = frmChoiceClient.ChoicedClient.Town.Value
				SClient.Comment.Value = frmChoiceClient.ChoicedClient.Comment.Value
				SClient.ClientCode.Value = frmChoiceClient.ChoicedClient.ClientCode.Value
				SClient.ClientType.Value = frmChoiceClient.ChoicedClient.ClientType.Value
				SClient.ClientName.Value = frmChoiceClient.ChoicedClient.ClientName.Value
				SClient.CustomerCode.Value = frmChoiceClient.ChoicedClient.CustomerCode.Value
				SClient.CustomerType.Value = frmChoiceClient.ChoicedClient.CustomerType.Value
				SClient.CustomerName.Value = frmChoiceClient.ChoicedClient.CustomerName.Value
			End If

			frmChoiceClient.Dispose()
			frmChoiceClient = Nothing

		ElseIf Not SMClient.InitClient(TransactionCode, SClient) And Not SMRental.InitClient(TransactionCode, SClient) Then
			bFoundClient = True
		ElseIf SClient.ClientType.Value = "NOINS" Then
			bFoundClient = True
		End If

		' InitOrder runs in every case, before any contract customer or captured address is copied
		' into SClient.
		SMOrder.InitOrder(TransactionCode, SClient)

		If bFoundContractCustomer Then

			SClient.Name.Value = ContractCustomer.Name.Value
			SClient.Address1.Value = ContractCustomer.Address1.Value
			SClient.Address2.Value = ContractCustomer.Address2.Value
			SClient.Address3.Value = ContractCustomer.Address3.Value
			SClient.PostCode.Value = ContractCustomer.PostCode.Value
			SClient.Town.Value = ContractCustomer.Town.Value
			SClient.Comment.Value = ContractCustomer.Comment.Value

		ElseIf bFoundClient Then

			Dim frmCustomerCapture As GUISale.frmCustomerCapture = New GUISale.frmCustomerCapture

			frmCustomerCapture.ShowDialog()

			Me.Refresh()

			If frmCustomerCapture.Cancel Then
				OK = False
			Else
				SClient.Name.Value = frmCustomerCapture.CustomerCapture.Name.Value
				SClient.Address1.Value = frmCustomerCapture.CustomerCapture.Address1.Value
				SClient.Address2.Value = frmCustomerCapture.CustomerCapture.Address2.Value
				SClient.Address3.Value = frmCustomerCapture.CustomerCapture.Address3.Value
				SClient.PostCode.Value = frmCustomerCapture.CustomerCapture.PostCode.Value
				SClient.Town.Value = frmCustomerCapture.CustomerCapture.Town.Value
				SClient.Comment.Value = frmCustomerCapture.CustomerCapture.Comment.Value
			End If

			frmCustomerCapture.Dispose()
			frmCustomerCapture = Nothing

		End If

		SetFocusOperationType()

		' A new number is given only when everything so far succeeded, the operation has none, and
		' no order is being modified. Example: NumInvoice 41 gives 42, stored on the operation and
		' on the cash desk. The desk is saved only if the operation update succeeded.
		If OK And SOperation.NumControlTicket = 0 And Not SMOrder.ModifyingOrder() Then
			NumberTicket = SCashDesk.NumInvoice + 1
			SOperation.NumControlTicket = NumberTicket
			SCashDesk.NumInvoice = NumberTicket

			OK = SOperation.UpdateNumControlTicket(False)
			If OK Then
				OK = SCashDesk.Update(False)
			End If
		Else
			' Otherwise the number already on the operation is reused, even if it is 0.
			NumberTicket = SOperation.NumControlTicket
		End If

		If OK Then
			OK = MGUISale.EditInvoicing(NumberTicket, TransactionCode, ContractCustomer, destination, SClient)
		End If

		EditTransactionInvoicing = OK

	End Function

	''' <summary>
	''' Runs once when the form loads. The order matters: flags and sizing come first, then the
	''' title and icon for the current mode, currency labels, keyboard, company combo and report
	''' header, and finally the transaction code and SaleActivated.
	''' </summary>
	Private Sub frmSale_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		Dim q As String

		bComponentsLoaded = True


		Call LimitationInit(False)

		' FirstTime stays True for the whole load and is cleared as the last step.
		FirstTime = True
		OKSetFocus = True
		OKSelectCurrency = False
		EscapeKey = False
		IsAdjusted = False
		lblCTLabel.Text = ""

		AllowServices()

		myForm.Frm = Me
		myForm.Size()
		myForm.CenterScreen()

		GUI.GTDBGrid.SetFlatStyle(TDBGridSale)

		' In the EUISMadj mode the form gets a different icon and title and the stop menu is
		' hidden. When the UI cash desk differs from the cash state's desk, the support,
		' stock-send, supervisor and related menus are hidden as well.
		If UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj Then
			Me.Icon = GGPLApplication_definst.GetApplicationIcon(GPLApplication.ApplicationEnum.AutoCAD)
			mnuCashDeskStop.Visible = False
			If UI.CashDesk.Code.Value <> GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode.Value Then
				mnuViewSupport.Visible = False
				mnuRecycleSupport.Visible = False
				mnuAppro.Visible = False
				mnuReportStockSendCashDesk.Visible = False
				mnuReportStockSendCashState.Visible = False
				mnuConnectSuper.Visible = False

			End If

			ApplicationTitle = GGPLApplication_definst.GetApplicationTitle(GPLApplication.ApplicationEnum.AutoCAD)

			' The last title part joins user, desk model, desk and position with dashes, so
			' position 3 ends the text with "-3".
			myForm.Title(GPLApplication.ApplicationEnum.AutoCAD, UI.CompanyLabel.Value, UI.Cashier.Surname.Value & " " & UI.Cashier.Name.Value, GSaleGSLGlobal_definst.GSL.SCashState.UserCode.Value & "-" & GSaleGSLGlobal_definst.GSL.SCashState.CashDeskModelCode.Value & "-" & GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode.Value & "-" & CStr(GSaleGSLGlobal_definst.GSL.SCashState.PositionNumber))
		Else
			ApplicationTitle = GGPLApplication_definst.GetApplicationTitle(GPLApplication.ApplicationEnum.SO)
			myForm.Title(GPLApplication.ApplicationEnum.SO, UI.CompanyLabel.Value, UI.CashDeskModel.Label.Value, UI.Cashier.Surname.Value & " " & UI.Cashier.Name.Value, UCase(UI.CashDesk.Label.Value))
			Me.Icon = GGPLApplication_definst.GetApplicationIcon(GPLApplication.ApplicationEnum.SO)

		End If

		' Stored after the title is set, so the title text as built above is kept.
		NormalFormTitle = Me.Text

		Call InitStatusbar()

		mnuCashDeskControl.Visible = False

		If Not SMClient.IsClientAllowed And Not SMRental.IsRentalAllowed Then mnuSearchClient.Enabled = False

		' Both totals start at zero formatted in their currency; the second-currency label is
		' hidden when there is no second currency.
		lblTotalAmount.Text = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(0)
		If Not GDataGDGlobal_definst.GD.SecondCurrency Is Nothing Then
			lblTotalAmountEUR.Text = GDataGDGlobal_definst.GD.SecondCurrency.FormatCurr(0)
		Else
			lblTotalAmountEUR.Visible = False
		End If

		AjustSize(1)
		AjustSize(2)

		fraPayCurrency.Left = fraAmount.Left
		fraPayCurrency.Width = fraAmount.Width

		Call LoadMessage()

		ColorGrid = True

		Call LoadColor()

		GEcboOperation.DatabaseName = UI.PathMessage
		GEcboOperation.Language = GBasicGBGlobal_definst.GB.Language
		GEcboOperation.Domain = DomainOperationSale

		Me.Configure()
		Me.LoadPaymentType()

		' Centres the keyboard frame. Example: a client width of 801 and a frame width of 600 give
		' 100.5, which Option Strict Off rounds to 100 (round half to even).
		Me.fraKeyboard.Left = (Me.ClientRectangle.Width - fraKeyboard.Width) / 2

		Call MTape.LoadKeyboard(cmdF, cmdShiftF, cmdCtrlF, cmdAltF)
		Call MTape.FormatKeyboard(fraKeyboard, lblTapesF, cmdF, cmdShiftF, cmdCtrlF, cmdAltF)

		'Fill compny Combo Code

		q = " SELECT LTRIM(rtrim(Company_Code)) AS tCode,Company_Code+' '+ Company_Name AS CodeName"
		q = q & " FROM TmpCDMCompany"
		q = q & " WHERE CashDeskModel_CompanyCode" & UI.CashDeskModel.CompanyCode.VBtoSQLEgal
		q = q & " AND CashDeskModel_Code" & UI.CashDeskModel.Code.VBtoSQLEgal

		q = q & " ORDER BY Company_Code"

		GComboCompany.DSN = GDataGDGlobal_definst.GD.DSN
		GComboCompany.SQL = q
		GComboCompany.BoundColumn = "tCode"
		GComboCompany.ListField = "CodeName"
		' With a single company configured, the query is run only to count rows; when that count
		' is 1, the combo is disabled and skipped by Tab.
		If GDataGDGlobal_definst.GD.NumberOfCompany = 1 Then
			Dim RecordsAffected As Integer
			Dim rsCompany As GBasic.GMDBResultSet = Nothing
			GDataGDGlobal_definst.GD.ExecuteQueryWithResult(q, rsCompany, RecordsAffected)
			If Not rsCompany Is Nothing Then
				rsCompany.Close()
			End If
			If RecordsAffected = 1 Then
				GComboCompany.TabStop = False
				GComboCompany.Enabled = False
			End If
		End If
		' The report header gets this cash state's company, user, position, desk and model codes.
		' In EUISMadj mode the accounting date is both bounds; otherwise the range runs from the
		' creation date to now. Make is called after all values are set.
		GReportGRGlobal_definst.GR.RSHeader.CompanyCodes.Add(GSaleGSLGlobal_definst.GSL.SCashState.CompanyCode.Value, Nothing, Nothing, Nothing)
		GReportGRGlobal_definst.GR.RSHeader.UserCodes.Add(GSaleGSLGlobal_definst.GSL.SCashState.UserCode.Value, Nothing, Nothing, Nothing)
		GReportGRGlobal_definst.GR.RSHeader.PositionNumbers.Add(CStr(GSaleGSLGlobal_definst.GSL.SCashState.PositionNumber), Nothing, Nothing, Nothing)
		GReportGRGlobal_definst.GR.RSHeader.CashDeskCodes.Add(GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode.Value, Nothing, Nothing, Nothing)
		GReportGRGlobal_definst.GR.RSHeader.CashDeskModelCodes.Add(GSaleGSLGlobal_definst.GSL.SCashState.CashDeskModelCode.Value, Nothing, Nothing, Nothing)
		If UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj Then
			GReportGRGlobal_definst.GR.RSHeader.AccountingBeginDate.Value = GSaleGSLGlobal_definst.GSL.SCashState.AccountingDate.Value
			GReportGRGlobal_definst.GR.RSHeader.AccountingEndDate.Value = GSaleGSLGlobal_definst.GSL.SCashState.AccountingDate.Value
		Else
			GReportGRGlobal_definst.GR.RSHeader.AccountingBeginDate.Value = GSaleGSLGlobal_definst.GSL.SCashState.CreationDate.Value
			GReportGRGlobal_definst.GR.RSHeader.AccountingEndDate.Value = Now
		End If
		GReportGRGlobal_definst.GR.RSHeader.ConnectCompanyCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.CompanyCode.Value
		GReportGRGlobal_definst.GR.RSHeader.Make()

		' Loads the current transaction into the form, then starts the sale timer with the
		' configured interval.
		UpdateTransactionCode(GGlobal.SOperation.TransactionCode, False)
		SaleActivated()
		tmrSale.Interval = UI.tmrSaleInterval
		Me.FirstTime = False

	End Sub


	''' <summary>
	''' Errors in every line are ignored through On Error Resume Next, so a failure does not stop
	''' the load.
	''' </summary>
	Private Sub SaleActivated()

		On Error Resume Next

		Dim dsn As New GBasic.GDsn

		' Opens the cash state's file under the name "GCashState" and calls AddNew on it.
		dsn.InitAccess("GCashState", GSaleGSLGlobal_definst.GSL.SCashState.GetFileName)

		dsn.AddNew(False)


		' Controls are locked when in EUISMadj mode and bit value 8 of Status is set. Example:
		' Status 12 gives 12 And 8 = 8, so the controls lock; Status 4 gives 0, so they do not.
		If UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj And (GSaleGSLGlobal_definst.GSL.SCashState.Status And 8) = 8 Then LockControlConsult()

	End Sub


	''' <summary>
	''' In performance test mode the form closes as soon as it is activated.
	''' </summary>
	Private Sub frmSale_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

		If GGlobal.bTestPerformanceMode Then
			Me.Close()
		Else
			' The Static flag keeps its value between activations, so focus moves to the operation
			' type only on the first one.
			Static FirstActivation As Boolean = True
			If FirstActivation Then
				FirstActivation = False
				SetFocusOperationType()
			End If
		End If
	End Sub


	''' <summary>
	''' Gives the combos and start date the grey control background, uses red for totals and payment
	''' frames, and uses blue for turnover when it is configured.
	''' </summary>
	Private Sub LoadColor()

		GComboCompany.BackColor = System.Drawing.SystemColors.Control
		GComboContractCustomer.BackColor = System.Drawing.SystemColors.Control
		GComboPriceGroup.BackColor = System.Drawing.SystemColors.Control
		GEcboOperation.BackColor = System.Drawing.SystemColors.Control
		mskStartValidityDate.BackColor = System.Drawing.SystemColors.Control

		TDBGridSale.Styles("HighlightRow").ForeColor = Color.Black
		' Rebuilds the system Control colour from its ARGB value, so the grid heading and record
		' selector get a plain colour with the same shade.
		Dim Oct_Renamed As Color = Color.FromArgb(SystemColors.Control.ToArgb)

		TDBGridSale.HeadingStyle.BackColor = Oct_Renamed
		TDBGridSale.RecordSelectorStyle.BackColor = Oct_Renamed

		If GGlobal.SConfig.TurnOver Then
			fraCA.ForeColor = MeBlue
			lblCA.ForeColor = MeBlue
			lblCAEUR.ForeColor = MeBlue
		End If
		lblTotalAmount.ForeColor = Color.Red
		lblTotalAmountEUR.ForeColor = Color.Red
		fraPayed.ForeColor = Color.Red

		lblPayCurrency.ForeColor = Color.Red
		fraPayCurrency.ForeColor = Color.Red
		lblRepayCurrency.ForeColor = Color.Red
		fraRepayCurrency.ForeColor = Color.Red

	End Sub

End Class
