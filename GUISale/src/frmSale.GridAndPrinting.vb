' Fills the sale grid with the current cash state's operations and drives ticket printing by
' polling. A timer tick calls TestEditTicket, which finds the operation still being printed and
' decides whether the next print is a regular ticket or a duplicate. It then builds the matching
' request code and looks up the device request. Depending on the request status it keeps waiting,
' asks the cashier through Retry, or records the failure through LogError and SignalError, which
' both work on the form-level SError record. When a print finishes, the operation's counters are
' advanced and saved, and UpdateGrid reloads the grid once every ticket and duplicate is done.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports GUISale.Commun
Imports GUI
Imports GSale.GDeclaration
Imports GData
Imports GCard
Imports GReport
Imports GDevice
Imports GBasic.GBErrorHandler
Imports GBasic
Imports GBasic.GBConvert
Imports System.Data.OleDb
Imports GSale
Imports GDevice.GRequest
Imports GDevice.GDeclaration
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmSale
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Reloads the grid, then recomputes turnover and menu states; RefreshAmount is only read, and
	''' when it is False the amount panel is left untouched.
	''' </summary>
	Public Sub UpdateGrid(ByRef RefreshAmount As Boolean)
		Dim sSQL As String
		Dim TotalCA As Double
		Dim TotalCAEur As Double
		Dim CAEURReal As Boolean
		Dim SOper As New GSale.GSOperation

		sSQL = "SELECT InternalRef,TransactionCode,NumberOfPrinted,OperationType,Quantity,"
		sSQL = sSQL & "TRIM(TicketCode)+TRIM(str([Usage])) AS TCode,Label AS Indication,"
		sSQL = sSQL & "TicketPrice,AmountLabel"
		sSQL = sSQL & " FROM SOperation"
		sSQL = sSQL & " WHERE SCashState_InternalRef" & GSaleGSLGlobal_definst.GSL.SCashState.InternalRef.VBtoSQLEgal
		sSQL = sSQL & " AND CompanyCode" & GSaleGSLGlobal_definst.GSL.SCashState.CompanyCode.VBtoSQLEgal
		' A value of -1 means no limit; otherwise only the last N transactions are shown, e.g.
		' EditTransactionCode 120 and NumberTransaction 5 keep TransactionCode >= 115.
		If SConfig.NumberTransaction <> -1 Then
			sSQL = sSQL & " AND (TransactionCode >= (" & CStr(EditTransactionCode)
			sSQL = sSQL & " - " & CStr(SConfig.NumberTransaction) & "))"
		End If
		' The parenthesis opened here is closed after the optional link clause, so every
		' OperationType alternative stays inside one AND group with the cash state and company
		' filters.
		sSQL = sSQL & " And (OperationType=" & CStr(0)
		sSQL = sSQL & " Or OperationType=" & CStr(4)
		sSQL = sSQL & " Or OperationType=" & CStr(8)
		sSQL = sSQL & " Or OperationType=" & CStr(11)
		sSQL = sSQL & " Or OperationType=" & CStr(2)
		sSQL = sSQL & " Or OperationType=" & CStr(3)
		sSQL = sSQL & " Or OperationType=" & CStr(6)
		sSQL = sSQL & " Or OperationType=" & CStr(13)
		If SConfig.LinkTicket Then
			sSQL = sSQL & " OR OperationType IN " & GSaleGSLGlobal_definst.GSL.QueryLinkOperations
		End If
		sSQL = sSQL & ")"
		' The sort order follows the scroll setting so the newest operation is the row the grid
		' moves to below (first when scrolling from the top, last otherwise).
		If SConfig.GridScroll = EGridScroll.EGSTop Then
			sSQL = sSQL & " ORDER BY InternalRef DESC"
		Else
			sSQL = sSQL & " ORDER BY InternalRef"
		End If

		RefreshDatabaseSale(sSQL)

		' The grid is only moved when the query returned rows.
		If dtGridSale.Rows.Count > 0 Then
			If (SConfig.GridScroll = EGridScroll.EGSTop) Then
				TDBGridSale.MoveFirst()
			Else
				TDBGridSale.MoveLast()
			End If
			TDBGridSale.Refresh()
		End If

		If RefreshAmount Then
			UpdateAmount()
		End If

		' CalculateTurnOver fills TotalCA, TotalCAEur and CAEURReal by reference; CAEURReal
		' decides whether the second-currency label is shown.
		GSaleGSLGlobal_definst.GSL.CalculateTurnOver(GDataGDGlobal_definst.GD.MainCurrency, GDataGDGlobal_definst.GD.SecondCurrency, TotalCA, TotalCAEur, CAEURReal)
		' In sale mode the cash state control is kept in step with the computed turnover, and it
		' is only redrawn when the value actually changed.
		If UI.CurrentMode = EUISaleMode.EUISMSale And SCashStateControl.TurnOver.Value <> TotalCA Then
			SCashStateControl.TurnOver.Value = TotalCA
			UpdateSCashStateControl()
		End If
		If SConfig.TurnOver Then
			lblCA.Text = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(TotalCA)
			If CAEURReal Then
				lblCAEUR.Text = GDataGDGlobal_definst.GD.SecondCurrency.FormatCurr(TotalCAEur)
				lblCAEUR.Visible = True
			Else
				lblCAEUR.Visible = False
			End If
		End If

		' This only ever ticks the deposit box; when DefaultDeposit is False the cashier's current
		' choice is kept.
		If SConfig.DefaultDeposit Then
			chkDeposit.Checked = SConfig.DefaultDeposit
		End If

		Call GSaleGSLGlobal_definst.GSL.FindLastOperation(SOper)
		' The stop, exit and auto-print menus are enabled only when the last operation has type 6
		' and no order code.
		If SOper.OperationType = 6 And SOper.OrderCode.Value = "" Then
			mnuCashDeskStop.Enabled = True
			mnuCashDeskExit.Enabled = True
			mnuAutoPrint.Enabled = True
		Else
			mnuCashDeskStop.Enabled = False
			mnuCashDeskExit.Enabled = False
			mnuAutoPrint.Enabled = False
		End If

	End Sub

	''' <summary>
	''' Rewrites each cell's display text by column index. Column 4 holds the operation type code
	''' and is replaced by message text; types 6, 7, 9, 10 and 12 show nothing. A leading vbCrLf
	''' puts the text on the second line of the cell, while types 4 and 11 fill both lines.
	''' </summary>
	Private Sub TDBGridSale_FormatText(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles TDBGridSale.FormatText
		Select Case eventArgs.ColIndex
			Case 4
				Dim nOperationType As String
				' The type is handled as a string, which is why every case compares against CStr
				' of a number.
				nOperationType = eventArgs.Value
				Select Case nOperationType
					Case CStr(6), CStr(7), CStr(9), CStr(10), CStr(12)
						eventArgs.Value = ""
					Case CStr(0)
						eventArgs.Value = vbCrLf & MMessage.FindMessage(7, 0)
					Case CStr(4)
						eventArgs.Value = GGlobal.MMessage.FindMessage(7, 2) & vbCrLf & GGlobal.MMessage.FindMessage(7, 0)
					Case CStr(8)
						eventArgs.Value = vbCrLf & GGlobal.MMessage.FindMessage(7, 4)
					Case CStr(11)
						eventArgs.Value = GGlobal.MMessage.FindMessage(7, 5) & vbCrLf & GGlobal.MMessage.FindMessage(7, 4)
					Case CStr(2), CStr(3)
						eventArgs.Value = vbCrLf & GGlobal.MMessage.FindMessage(7, 1)
					Case CStr(13)
						eventArgs.Value = vbCrLf & GGlobal.MMessage.FindMessage(7, 6)
				End Select
			' A zero is left as is; any other value is pushed to the second line.
			Case 5, 6
				If eventArgs.Value <> "0" Then eventArgs.Value = vbCrLf & eventArgs.Value
			Case 9
				eventArgs.Value = vbCrLf & GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(eventArgs.Value)
			' Columns 7 and 8 are deliberately left unformatted.
			Case 7, 8
			Case 10
				If eventArgs.Value <> "" Then eventArgs.Value = vbCrLf & Trim(eventArgs.Value)
		End Select
	End Sub


	''' <summary>
	''' Entering the grid switches the highlighted row to the selection colour and re-evaluates the
	''' modify and delete buttons.
	''' </summary>
	Private Sub TDBGridSale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGridSale.Enter
		TDBGridSale.Styles("HighlightRow").ForeColor = MeGridSelect
		TDBGridSale.Refresh()
		SetEnabledTape(True)
		Call UpdateButtons()
	End Sub
	''' <summary>
	''' When ColorGrid is set, leaving the grid restores the black highlight and disables modify and
	''' delete, unless focus moved to that very button so its click still works. Any error, e.g.
	''' from reading the active control, is skipped by On Error Resume Next.
	''' </summary>
	Private Sub TDBGridSale_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGridSale.Leave
		On Error Resume Next
		If ColorGrid Then
			TDBGridSale.Styles("HighlightRow").ForeColor = System.Drawing.Color.Black
			TDBGridSale.Refresh()
			If VB6.GetActiveControl.Name <> "cmdModify" Then
				cmdModify.Enabled = False
			End If
			If VB6.GetActiveControl.Name <> "cmdDelete" Then
				cmdDelete.Enabled = False
			End If
		End If
	End Sub

	Private Sub TDBGridSale_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGridSale.RowColChange
		UpdateButtons()
	End Sub

	''' <summary>
	''' Both buttons are disabled first and re-enabled only for a row of the current transaction
	''' (column 1 equals SOperation.TransactionCode) with a negative quantity. The row's type must
	''' be a main operation equal to the current operation's type, and its ticket number must not be
	''' a card no-sale.
	''' </summary>
	Private Sub UpdateButtons()
		Dim nOperationType As GSale.GDeclaration.EOperation
		Dim nQuantity As Integer
		Dim dTicketNumber As Double
		Dim nBookmark As Integer
		' With On Error Resume Next, a failing cell read leaves both buttons in the disabled state
		' set just before.
		On Error Resume Next
		If ActiveControl Is TDBGridSale Then
			If Not OKAuFilDeLeau() Then
				cmdModify.Enabled = False
				cmdDelete.Enabled = False
				nBookmark = TDBGridSale.Bookmark
				' Grid columns 0 to 3 are read here as ticket number, transaction code, operation
				' type and quantity.
				If TDBGridSale.Columns.Item(1).CellValue(nBookmark) = SOperation.TransactionCode Then
					dTicketNumber = TDBGridSale.Columns.Item(0).CellValue(nBookmark)
					nOperationType = TDBGridSale.Columns.Item(2).CellValue(nBookmark)
					nQuantity = TDBGridSale.Columns.Item(3).CellValue(nBookmark)
					If GSaleGSLGlobal_definst.GSL.IsMainOperation(nOperationType) And SOperation.OperationType = nOperationType And nQuantity < 0 Then
						If Not SMMagCard.IsCardNoSale(dTicketNumber) Then
							cmdModify.Enabled = True
							cmdDelete.Enabled = True
						End If
					End If
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Fills the shared SError record from the request and operation and appends it to the
	''' operation. The internal ref is bumped on every call so each logged error gets a new one.
	''' </summary>
	Private Sub LogError(ByRef Request As GRequest, ByRef SOperation As GSale.GSOperation)
		Dim LocalPrinter As GDevice.GPrinter
		SError.ErrorInternalRef = SError.ErrorInternalRef + 1
		SError.ErrorDate.Value = Now
		SError.ErrorCode = Request.Status
		SError.PrinterCode = Request.LocalPrinterCode
		If Request.LocalPrinterCode > 0 Then
			LocalPrinter = GPrinter.GetPrinter(Request.LocalPrinterCode)
			If Not LocalPrinter Is Nothing Then
				SError.PrinterLabel.Value = LocalPrinter.PrinterName
				SError.PrinterTypeCode = LocalPrinter.PrinterTypeCode
			End If
		End If
		' The ticket number is the base number plus tickets already printed, e.g. NumFirstTicket
		' 500 with NumberOfPrinted 2 gives 502.
		If GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value Then
			SError.TicketNumber = SOperation.NumControlTicket + SOperation.NumberOfPrinted
		Else
			SError.TicketNumber = SOperation.NumFirstTicket + SOperation.NumberOfPrinted
		End If
		' For statuses 4, 20 and 22 no label is derived; otherwise a label already set by the
		' caller wins, then StatusText, then the device's status text.
		If Request.Status <> 4 And Request.Status <> 22 And Request.Status <> 20 Then
			If SError.Label.Value = "" Then
				If Request.StatusText = "" Then
					SError.Label.Value = Request.GetStatus()
					SError.Label.Replace(vbCrLf, " ")
				Else
					SError.Label.Value = Request.StatusText
				End If
			End If
		End If
		' Trimming first lets a label that started with blanks followed by a line break lose that
		' break too.
		SError.Label.Value = Trim(SError.Label.Value)
		If VB.Left(SError.Label.Value, 2) = vbCrLf Then
			SError.Label.Value = Mid(SError.Label.Value, 3)
		End If
		Call SOperation.AddNewSError(SError, True)
	End Sub

	''' <summary>
	''' Marks the request as failed (status 18) and saves it. It then flags the operation by
	''' appending " *" to its label, once only, and saves the operation in update mode.
	''' </summary>
	Private Sub SignalError(ByRef Request As GRequest, ByRef SOperation As GSale.GSOperation)
		Dim Success As Boolean
		Request.Status = 18
		Request.LogMessage = "GUISale.SignalError (1) : " & CStr(Request.NumberOfPrinted) & "/" & CStr(Request.Quantity) & " (" & CStr(Request.Status) & " - " & Request.StatusText & ")"
		Success = Request.UpdateInProcess
		If VB.Right(SOperation.Label.Value, 1) <> "*" Then
			SOperation.Label.Value = SOperation.Label.Value & " *"
		End If
		Success = MGUISale.AddNewUpdateSOperation(SOperation, GDeclaration.EAddNewUpdateSOperation.EUpdateMode, True)
	End Sub

	''' <summary>
	''' Asks the cashier to retry or cancel a failed print. It returns True when the request was
	''' reset to status 19 for another attempt, and False when the failure was logged and signalled.
	''' </summary>
	Private Function Retry(ByVal Request As GRequest, ByVal ps As GData.GPrintSupport, ByRef SOperation As GSale.GSOperation, ByRef NumOrder As Short, ByRef Duplicata As Boolean) As Boolean
		Dim mess As String
		Dim err_mess As String
		Dim Cancel As MsgBoxResult
		Dim CardStatus As String
		Dim GInputBox As New GInputBox
		Dim NumTicket As Integer

		mess = MMessage.FindMessage(12, 35) & " " & BuildMessagePrintSupport(ps)
		mess = mess & vbCrLf & vbCrLf & Request.GetStatus()
		' Status 50 also shows the serial number the device asked to check.
		If Request.Status = 50 Then
			mess = mess & " : " & vbCrLf & Request.SerialNumberToCheck.Value
		End If
		If Request.StatusText <> "" Then
			mess = mess & vbCrLf & vbCrLf & Request.StatusText
		End If
		If GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value Then
			NumTicket = SOperation.NumControlTicket
		Else
			NumTicket = SOperation.NumFirstTicket
		End If
		' NumOrder is 1-based, e.g. NumControlTicket 1000 and NumOrder 3 give ticket 1002.
		NumTicket = NumTicket + NumOrder - 1
		err_mess = MMessage.FindMessage(12, IIf(Duplicata, EMsgBox.EMBPrintingDuplicata, EMsgBox.EMBPrintingTicket)) & " " & SOperation.TicketCode.Value & Trim(Str(SOperation.Usage)) & " (" & NumTicket.ToString() & ")"
		Cancel = MsgBox(mess, MsgBoxStyle.RetryCancel + MsgBoxStyle.Question + MsgBoxStyle.Critical, err_mess)
		Me.Refresh()
		' Cancelling a cancel operation needs cashier rights or a supervisor login; if the login
		' fails, the answer is turned into Retry and the supervisor is cleared.
		If Cancel = MsgBoxResult.Cancel AndAlso GSaleGSLGlobal_definst.GSL.IsCancelOperation(SOperation.OperationType) AndAlso Not CashierCanCancel() Then
			If Not frmConnectSuper.ShowConnect() Then
				UI.SuperCashier = Nothing
				Cancel = MsgBoxResult.Retry
			End If
			Me.Refresh()
		End If
		' On cancel, the cashier's typed card status becomes the error label, falling back to the
		' device status text when left empty.
		If Cancel = MsgBoxResult.Cancel Then
			CardStatus = ""
			Call GInputBox.InputValue(MMessage.FindMessage(1, 109), MMessage.FindMessage(1, 111), CardStatus, "")
			Me.Refresh()
			SError.Label.Value = CardStatus
			If SError.Label.Value = "" Then
				SError.Label.Value = GDeviceGDevGlobal_definst.GDev.GetStatus(Request.Status)
			End If
			SError.Source = 3
			Call LogError(Request, SOperation)
			Call SignalError(Request, SOperation)
			Retry = False
		Else
			' On retry, the label is cleared so LogError derives it from the request status.
			SError.Source = 1
			SError.Label.Value = ""
			Call LogError(Request, SOperation)
			Request.Status = 19
			Request.StatusText = ""
			Request.LogMessage = "GUISale.Retry (1) : " & CStr(Request.NumberOfPrinted) & "/" & CStr(Request.Quantity) & " (" & CStr(Request.Status) & " - " & Request.StatusText & ")"
			Call Request.UpdateInProcess()
			Retry = True
		End If


	End Function

	''' <summary>
	''' The static flag skips a tick that arrives while the previous one is still running, e.g.
	''' while a message box from TestEditTicket is open. CheckDongle runs only if bCheckDonglePrint
	''' was set to True during TestEditTicket.
	''' </summary>
	Private Sub tmrSale_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrSale.Tick
		Static TimerExclu As Boolean
		If Not TimerExclu Then
			TimerExclu = True
			bCheckDonglePrint = False
			TestEditTicket(0, False)
			If bCheckDonglePrint Then
				CheckDongle()
			End If
			DisplayServersOffline()
			TimerExclu = False
		End If
	End Sub

	''' <summary>
	''' Handles one print step of the operation in process for EditTransactionCode. It returns True
	''' when that operation and its print support were found, otherwise False; in that case EndPrint
	''' runs if WaitEndPrint is set.
	''' </summary>
	Public Function TestEditTicket(ByRef FirstInternalRef As Double, Optional ByRef bRequestFound As Boolean = False) As Boolean
		Dim SOperation As New GSale.GSOperation
		Dim Request As New GDevice.GRequest
		Dim aRequestFound As Boolean
		Dim OrderFound As Integer
		Dim NumOrder As Short
		Dim Success As Boolean
		Dim RequestCode As New GBasic.GBString
		Dim PrintSupport As GSale.GSSaleSupport = New GSale.GSSaleSupport
		Dim TicketDuplicata As Boolean
		Dim MsgTitle As String
		Dim MsgSupportCannotPrint As String
		Dim NumTicket As Integer
		Dim bIsCancel As Boolean
		Dim bRetry As Boolean

		Success = True
		bRequestFound = False

		Success = GSaleGSLGlobal_definst.GSL.FindSOperationInProcess(EditTransactionCode, FirstInternalRef, OrderFound, SOperation)
		If Success Then
			TicketDuplicata = False
			' A duplicate count of -2 switches duplicate handling off for this operation.
			If SOperation.NumberOfDuplicate <> -2 Then
				' With DuplicataAfterTickets, duplicates start only once every ticket is printed,
				' e.g. Quantity -3 and NumberOfPrinted 3. Otherwise a duplicate is pending
				' whenever fewer duplicates than tickets exist, and it follows the latest printed
				' ticket.
				If SConfig.DuplicataAfterTickets Then
					bIsCancel = (SOperation.NumberOfPrinted = Abs(SOperation.Quantity))
					NumOrder = SOperation.NumberOfDuplicate + 1
				Else
					bIsCancel = (SOperation.NumberOfDuplicate < SOperation.NumberOfPrinted)
					NumOrder = SOperation.NumberOfPrinted
				End If
			Else
				bIsCancel = False
			End If

			If bIsCancel Then
				Success = SOperation.FindSSaleSupport(NumOrder, PrintSupport)
				' A support without the duplicate flag needs no printed duplicate, so it is
				' counted as done and saved at once.
				If PrintSupport.Duplicate.Value Then
					NumOrder = SOperation.NumberOfDuplicate + 1
					Success = MGUISale.FindDuplicateSSaleSupport(SOperation, PrintSupport)
					If Success Then
						RequestCode.Value = MGUISale.MakeDuplicateRequestCode(SOperation, NumOrder)
						TicketDuplicata = True
					End If
				Else
					SOperation.NumberOfDuplicate = SOperation.NumberOfDuplicate + 1
					'Update duplicata number on DatabaseSale
					SOperation.Update(True)
					If (SOperation.NumberOfPrinted = Abs(SOperation.Quantity)) And (SOperation.NumberOfDuplicate = -2 Or SOperation.NumberOfDuplicate = Abs(SOperation.Quantity)) Then
						Dim bUpdateAmount As Boolean = False
						Call UpdateGrid(bUpdateAmount)
					End If
				End If
			End If
			If Not TicketDuplicata Then
				' The next regular ticket follows those already printed, e.g. 2 printed gives
				' NumOrder 3.
				NumOrder = SOperation.NumberOfPrinted + 1
				Success = SOperation.FindSSaleSupport(NumOrder, PrintSupport)
				If Success Then
					RequestCode.Value = MGUISale.MakeRequestCode(SOperation, NumOrder)
				End If
			End If
		Else
			' No operation in process: the status bar is cleared unless TempoDebit is set.
			If Not TempoDebit Then
				SetStatusBarText("")
			End If
		End If
		If Success Then
			TestEditTicket = True
			' The device request is matched by cash desk, request code and the support's local and
			' distant printers.
			aRequestFound = GDeviceGDevGlobal_definst.GDev.FindRequestInProcess(GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode, RequestCode, PrintSupport.LocalPrinterCode, PrintSupport.DistantPrinterCode, Request)
			If aRequestFound Then
				bRequestFound = True
				Call UpdateDuplicateRequest(TicketDuplicata, Request, SOperation, NumOrder)
				If Request.Status = 4 Then
					Call AddSerialNumberAndUPID(TicketDuplicata, Request, SOperation, NumOrder, True)
					If Not TicketDuplicata And Request.SerialNumber.Value <> "" Then
						SMPhoto.TreatPhoto(SOperation, Request, NumOrder)
					End If
				End If
				NumTicket = IIf(GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value, SOperation.NumControlTicket, SOperation.NumFirstTicket) + NumOrder - 1
				Dim eSupportType As GDevice.GDeclaration.SupportTypeEnum
				' Support type 1 is looked up for regular tickets of cancel operations, type 0 for
				' everything else.
				If Not TicketDuplicata AndAlso GSaleGSLGlobal_definst.GSL.IsCancelOperation(SOperation.OperationType) Then
					eSupportType = 1
				Else
					eSupportType = 0
				End If
				Dim Support As GData.GPrintSupport = GData.GPrintSupport.FindValidPrintSupport(SOperation.TicketCompanyCode.Value, _
					 PrintSupport.SupportCode.Value, eSupportType)
				Select Case Request.Status
					' These statuses keep the request in process, so the next tick examines it
					' again.
					Case 0, 1, 5, 9, 18, 19
						bRetry = True
					Case 4
						If Request.NumberOfPrinted <> Request.Quantity Then
							bRetry = Me.Retry(Request, Support, SOperation, NumOrder, TicketDuplicata)
						Else
							bRetry = False
						End If
					' For statuses 20 and 22 the cashier is informed, and the request is reset to
					' status 5 and saved, which the next tick treats as still waiting.
					Case 20, 22
						MsgSupportCannotPrint = GGlobal.MMessage.FindMessage(12, 35) & BuildMessagePrintSupport(Support) & vbCrLf & vbCrLf & Request.GetStatus
						MsgTitle = GGlobal.MMessage.FindMessage(12, 33) & " " & SOperation.TicketCode.Value & Trim(Str(SOperation.Usage)) & " (" & CStr(NumTicket) & ")"
						MsgBox(MsgSupportCannotPrint, vbInformation, MsgTitle)
						Me.Refresh()
						Request.Status = 5
						Request.LogMessage = "GUISale.TestEditTicket (1) : " & CStr(Request.NumberOfPrinted) & "/" & CStr(Request.Quantity) & " (" & CStr(Request.Status) & " - " & Request.StatusText & ")"
						Success = Request.UpdateInProcess
						bRetry = True
					' These statuses end the attempt: the error is logged with source 3 and
					' signalled, and the request is removed below.
					Case 21, 23, 24, 25, 26, 42, 70
						MsgSupportCannotPrint = GGlobal.MMessage.FindMessage(12, 35) & BuildMessagePrintSupport(Support) & vbCrLf & vbCrLf & Request.GetStatus
						If Request.StatusText <> "" Then
							MsgSupportCannotPrint = MsgSupportCannotPrint & vbCrLf & vbCrLf & Request.StatusText
						End If
						MsgTitle = GGlobal.MMessage.FindMessage(12, 33) & " " & SOperation.TicketCode.Value & Trim(Str(SOperation.Usage)) & " (" & CStr(NumTicket) & ")"
						MsgBox(MsgSupportCannotPrint, vbExclamation, MsgTitle)
						SError.Source = 3
						SError.Label.Value = ""
						Call LogError(Request, SOperation)
						Call SignalError(Request, SOperation)
						bRetry = False
					Case Else
						bRetry = Me.Retry(Request, Support, SOperation, NumOrder, TicketDuplicata)
				End Select

				' The finished request is deleted and the matching counter is advanced; the Real
				' counters and the support's RealQuantityUsed grow only for status 4 or 22.
				If Not bRetry Then
					Request.LogMessage = "GUISale.TestEditTicket (2) : " & CStr(Request.NumberOfPrinted) & "/" & CStr(Request.Quantity) & " (" & CStr(Request.Status) & " - " & Request.StatusText & ")"
					Success = Request.DeleteInProcess(False)
					If TicketDuplicata Then
						SOperation.NumberOfDuplicate = SOperation.NumberOfDuplicate + 1
						If Request.Status() = 4 Or Request.Status() = 22 Then
							SOperation.RealNumberOfDuplicate = SOperation.RealNumberOfDuplicate + 1
						End If
					Else
						SOperation.NumberOfPrinted = SOperation.NumberOfPrinted + 1
						If Request.Status() = 4 Or Request.Status() = 22 Then
							SOperation.RealNumberOfPrinted = SOperation.RealNumberOfPrinted + 1
							Success = SOperation.FindSSaleSupport(SOperation.RealNumberOfPrinted, PrintSupport)
							If Success Then
								PrintSupport.RealQuantityUsed = PrintSupport.RealQuantityUsed + 1
								Success = SOperation.UpdateSSaleSupport(PrintSupport, True)
							End If

						End If
					End If
					Call SOperation.Update(True)
					' The grid is reloaded once all tickets are printed and duplicates are either
					' switched off or also complete.
					If (SOperation.NumberOfPrinted = Abs(SOperation.Quantity)) And (SOperation.NumberOfDuplicate = -2 Or SOperation.NumberOfDuplicate = Abs(SOperation.Quantity)) Then
						Dim bUpdateAmount As Boolean = False
						Call UpdateGrid(bUpdateAmount)
					End If
				ElseIf TicketDuplicata Then
					' While prints remain, the status bar shows progress, e.g. NumberOfPrinted 1
					' and Quantity 4 give "2/4" with ticket number base + 1.
					If SOperation.NumberOfDuplicate < SOperation.Quantity Then
						NumTicket = IIf(GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value, SOperation.NumControlTicket, SOperation.NumFirstTicket) + SOperation.NumberOfDuplicate
						SetStatusBarText(MMessage.FindMessage(1, 64) & " " & Trim(Str(SOperation.NumberOfDuplicate + 1)) & "/" & Trim(Str(SOperation.Quantity)) & " " & SOperation.TicketCode.Value & Trim(Str(SOperation.Usage)) & " " & CStr(NumTicket) & " - " & MMessage.FindMessage(1, 123))
					End If
				ElseIf SOperation.NumberOfPrinted < SOperation.Quantity Then
					NumTicket = IIf(GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value, SOperation.NumControlTicket, SOperation.NumFirstTicket) + SOperation.NumberOfPrinted
					SetStatusBarText(MMessage.FindMessage(1, 64) & " " & Trim(Str(SOperation.NumberOfPrinted + 1)) & "/" & Trim(Str(SOperation.Quantity)) & " " & SOperation.TicketCode.Value & Trim(Str(SOperation.Usage)) & " " & CStr(NumTicket))
				End If
			End If
		Else
			TestEditTicket = False
			If WaitEndPrint Then
				EndPrint()
			End If
		End If
	End Function
End Class
