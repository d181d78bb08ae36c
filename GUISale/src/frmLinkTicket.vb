' Lets the cashier review the optional linked tickets of the current sale operation, change their
' quantities and, where allowed, their unit prices, and see the extra cost added to the sale
' total. On load, the optional records from GGlobal.MGUISale are copied into the array X, which is
' bound to the grid. Each grid edit recomputes the row amount and then the running total, which is
' shown both here and in frmSale. OK writes the grid back to the records and deletes those left at
' zero quantity; Cancel restores frmSale's total. Both report the outcome through
' frmSale.AddTicket.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Friend Class frmLinkTicket
	Inherits System.Windows.Forms.Form
	'--------------------------------------------------------------------------------
	' frmLinkTicket       (File gsale\gp\frmLinkTicket.frm)
	'--------------------------------------------------------------------------------
	' Frm Permettant d'ajouter un Ticket optionnel dans une vente
	'--------------------------------------------------------------------------------
	Private Enum ELabel
		''' <summary>
		''' Message numbers within message group 13, passed to FindMessage by LoadMessage; the form
		''' caption uses the literal 5, which equals EmnuTitle.
		''' </summary>
		EmnuQuantity = 0
		EmnuTicket = 1
		EmnuLabel = 2
		EmnuUnitPrice = 3
		EmnuAmount = 4
		EmnuTitle = 5
		EmnuOk = 7
		EmnuCancel = 8
		EmnuTotalSupp = 9
	End Enum
	
	' Indice des colonnes
	Private Const ColInt As Short = 0
	''' <summary>
	''' ColInt holds the record's InternalRef, the key OK uses to match rows back to records.
	''' ColIQte and ColIPri keep the loaded quantity and price, while ColQte and ColPri are the
	''' editable copies. ColLQte is the link quantity that multiplies each amount. LASTCOL is the
	''' upper column bound given to X.Redim.
	''' </summary>
	Private Const ColIQte As Short = 1
	Private Const ColQte As Short = 2
	Private Const ColTic As Short = 3
	Private Const ColLbl As Short = 4
	Private Const ColPri As Short = 5
	Private Const ColAmo As Short = 6
	Private Const ColLQte As Short = 7
	Private Const ColIPri As Short = 8
	Private Const ColPriceMode As Short = 9
	Private Const LASTCOL As Short = 9
	
	''' <summary>
	''' Backing store for the grid, with rows 0 to NbOptional - 1 and columns ColInt to LASTCOL.
	''' </summary>
	Private X As New GUI.GXArray
	
	Private SSLinkTicketManualPriceAllowed As Boolean
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		Dim DblBuf As Double
		' The unformatted total in frmSale is the sale amount without the optional tickets, so
		' reformatting it drops the supplement that CalculateLinkPrice added.
		DblBuf = StringToDouble(frmSale.DefInstance.lblTAmountNoFormat.Text)
		
		' Remet le titre frmSale en grand
		frmSale.DefInstance.lblTAmount.Text = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(DblBuf)
		' Vente non validée
		frmSale.DefInstance.AddTicket = False
		
		Me.Close()
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		
		Dim B As GLinkTicket
		Dim I As Short
		Dim J As Double
		Dim JJ As Integer
		Dim Flag As Boolean
		
		B = New GLinkTicket
		Flag = True
		I = 0
		
		' Commits any cell still being edited into X, so the last typed value is read below.
		TDBGridLinkTicket.UpdateData()
		
		Flag = GGlobal.MGUISale.FindFirstLinkTicket(B)
		
		While Flag
			
			' Création/modification/Suppression des LINKTICKET
			If B.LOptional.Value Then
				' Finds the grid row whose ColInt equals this record's InternalRef; a row with a
				' non-numeric quantity sets the record's quantity to 0.
				For JJ = 0 To frmSale.DefInstance.NbOptional - 1
					
					If X.Value(JJ, ColInt) = B.InternalRef Then
						If VB.IsNumeric(X.Value(JJ, ColQte)) Then
							B.Quantity = X.Value(JJ, ColQte)
							B.UnitPrice.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.RoundCurrencyPrecision(StringToDouble(X.Value(JJ, ColPri)))
							B.Amount.Value = X.Value(JJ, ColAmo)
							
						Else
							B.Quantity = 0
						End If
						Exit For
					End If
					
				Next 
				' The loop ends with JJ = NbOptional only when no row matched, for example after
				' the row was removed with Delete, so the record is marked for deletion.
				If JJ = frmSale.DefInstance.NbOptional Then
					B.Quantity = 0
				End If
				
				B.Update()
			End If
			I = I + 1
			Flag = GGlobal.MGUISale.FindNextLinkTicket(B)
		End While
		
		' Deletion happens in a separate pass, after every record has been updated. Records are
		' addressed by position 1 to I, and any record whose quantity is 0 is deleted.
		For J = 1 To I
			Flag = GGlobal.MGUISale.FindLinkTicket(J, B)
			If Flag Then
				If B.Quantity = 0 Then B.Delete()
			End If
		Next 
		
		' Indique que les Titres ont bien été créés/modifiés
		frmSale.DefInstance.AddTicket = True
		Me.Close()
	End Sub
	
	Private Sub frmLinkTicket_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		TDBGridLinkTicket.Focus()
	End Sub
	
	Private Sub frmLinkTicket_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		
		Dim KeyCode As Short = eventArgs.KeyCode
		' KeyData carries the modifier keys above bit 16, so Shift is 0 only when no Shift, Ctrl
		' or Alt is held.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		Dim A As GLinkTicket
		A = New GLinkTicket
		
		If Shift = 0 Then
			Select Case KeyCode
				Case System.Windows.Forms.Keys.Return
					cmdOk.PerformClick()
					eventArgs.Handled = True
				Case System.Windows.Forms.Keys.Escape
					cmdCancel.PerformClick()
					eventArgs.Handled = True
				Case System.Windows.Forms.Keys.Delete
					' Removes the current row from X and lowers NbOptional, which bounds the loops
					' in CalculateLinkPrice and cmdOk_Click, then recomputes the total without
					' that row.
					If frmSale.DefInstance.NbOptional <> 0 Then
						cmdOk.Focus()
						frmSale.DefInstance.NbOptional = frmSale.DefInstance.NbOptional - 1
						If frmSale.DefInstance.NbOptional <> 0 Then TDBGridLinkTicket.Update()
						
						X.Delete(ColIQte, TDBGridLinkTicket.Row)
						TDBGridLinkTicket.Refresh()
						Call CalculateLinkPrice()
						If TDBGridLinkTicket.VisibleRows > 0 Then
							TDBGridLinkTicket.Row = 0
							TDBGridLinkTicket.Focus()
						End If
						
					End If
					eventArgs.Handled = True
			End Select
		End If
	End Sub
	
	Private Sub frmLinkTicket_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim T As GData.GTicket
		Dim I As Integer
		Dim O As GLinkTicket
		Dim Flag As Boolean
		Dim C1 As C1.Win.C1TrueDBGrid.C1DisplayColumn
		
		O = New GLinkTicket
		T = New GData.GTicket
		
		GUI.GTDBGrid.SetFlatStyle(TDBGridLinkTicket)
		
		' Places the form below frmSale's operation combo, aligned to frmSale's left edge.
		Me.Top = frmSale.DefInstance.Top + frmSale.DefInstance.GEcboOperation.Top + 40
		Me.Left = frmSale.DefInstance.Left
		Flag = True
		
		SSLinkTicketManualPriceAllowed = GGlobal.UI.Cashier.Allow("SSLinkTicketManualPrice")
		
		Me.Text = GGlobal.MMessage.FindMessage(13, 5) & " - " & CStr(GGlobal.SOperation.Quantity) & " " & GGlobal.SOperation.TicketCode.Value & CStr(GGlobal.SOperation.Usage)
		
		C1 = TDBGridLinkTicket.Splits.Item(0).DisplayColumns.Item(ColPri)
		' The price column is unlocked only with this permission; BeforeColEdit further limits
		' editing to rows in manual price mode.
		If SSLinkTicketManualPriceAllowed Then
			C1.Locked = False
			C1.AllowFocus = True
		End If
		C1 = Nothing
		
		' Assumes NbOptional equals the number of records with LOptional set, since exactly that
		' many rows are filled below.
		X.Redim(0, frmSale.DefInstance.NbOptional - 1, ColInt, LASTCOL)
		I = 0
		Flag = GGlobal.MGUISale.FindFirstLinkTicket(O)
		While Flag
			If O.LOptional.Value Then
				X.Value(I, ColInt) = O.InternalRef
				X.Value(I, ColIQte) = O.Quantity
				X.Value(I, ColQte) = O.Quantity
				X.Value(I, ColLQte) = O.LinkQuantity
				' Ticket text is the link quantity, a space, then code and usage joined: link
				' quantity 2, code "AB" and usage 3 give "2 AB3".
				X.Value(I, ColTic) = CStr(O.LinkQuantity) & " " & O.Code.Value & Trim(Str(O.Usage))
				X.Value(I, ColLbl) = O.Label.Value
				X.Value(I, ColIPri) = O.UnitPrice.Value
				X.Value(I, ColPri) = O.UnitPrice.Value
				X.Value(I, ColAmo) = O.Amount.Value
				X.Value(I, ColPriceMode) = O.PriceMode
				
				I = I + 1
			End If
			Flag = GGlobal.MGUISale.FindNextLinkTicket(O)
		End While
		X.BindToGrid(TDBGridLinkTicket)
		
		TDBGridLinkTicket.Row = 0
		
		TDBGridLinkTicket.Refresh()
		
		Call LoadMessage()
		
		'Affiche Montant / Total supp
		Call CalculateLinkPrice()
	End Sub
	
	Private Sub TDBGridLinkTicket_BeforeColEdit(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.BeforeColEditEventArgs) Handles TDBGridLinkTicket.BeforeColEdit
		' Price editing is refused unless the cashier holds the manual-price permission and the
		' current row's price mode is ModeManual.
		If eventArgs.ColIndex = ColPri AndAlso (Not SSLinkTicketManualPriceAllowed Or TDBGridLinkTicket.Columns.Item(ColPriceMode).Value <> GData.GDeclaration.ETicketPriceMode.ModeManual) Then eventArgs.Cancel = True
	End Sub
	
	' Verification de la quantité/Prix
	Private Sub TDBGridLinkTicket_BeforeColUpdate(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles TDBGridLinkTicket.BeforeColUpdate
		
		On Error GoTo SubError
		
		' The parsed results are not kept; they only test the input. If a conversion raises an
		' error, SubError puts the cell's previous value back.
		Select Case eventArgs.ColIndex
			Case ColQte
				
				Dim I As Short
				I = UpgradeSupport.GBasicGBGlobal_definst.GB.StringToInteger(TDBGridLinkTicket.Columns.Item(eventArgs.ColIndex).Value)
				
			Case ColPri
				
				Dim D As Double
				D = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.RoundCurrencyPrecision(StringToDouble(TDBGridLinkTicket.Columns.Item(eventArgs.ColIndex).Value))
				
		End Select
		Exit Sub
SubError: 
		TDBGridLinkTicket.Columns.Item(eventArgs.ColIndex).Value = eventArgs.OldValue
		Exit Sub
	End Sub
	
	' Just calculate the total amount of price
	Private bReenterCellUpdate As Boolean
	''' <summary>
	''' The handler writes to grid cells, which can raise Change again; the flag ignores those
	''' nested calls.
	''' </summary>
	Private Sub TDBGridLinkTicket_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGridLinkTicket.Change
		
		If Not bReenterCellUpdate Then
			bReenterCellUpdate = True
			
			Dim ArticleQuantity As Short
			Dim ArticlePrice As Double
			With TDBGridLinkTicket.Columns
				
				If SSLinkTicketManualPriceAllowed And .Item(ColPriceMode).Value = GData.GDeclaration.ETicketPriceMode.ModeManual Then
					ArticlePrice = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.RoundCurrencyPrecision(StringToDouble(.Item(ColPri).Value))
				Else
					' Outside manual pricing, any typed price is replaced by the loaded price.
					.Item(ColPri).Value = .Item(ColIPri).Value
					ArticlePrice = StringToDouble(.Item(ColIPri).Value)
				End If
				If VB.IsNumeric(.Item(ColQte).Value) Then
					ArticleQuantity = UpgradeSupport.GBasicGBGlobal_definst.GB.StringToInteger(.Item(ColQte).Value)
					
					' Without SSLinkTicketQuantity, a quantity may not move further from zero than
					' the loaded one: loaded 3 and typed 5 resets to 3, typed 2 is kept; loaded -2
					' and typed -4 resets to -2. With the permission, input is cut to four
					' characters, so "12345" becomes "1234".
					If Not GGlobal.UI.Cashier.Allow("SSLinkTicketQuantity") Then
						If (ArticleQuantity > 0 And ArticleQuantity > UpgradeSupport.GBasicGBGlobal_definst.GB.StringToInteger(.Item(ColIQte).Value)) Or (ArticleQuantity < 0 And ArticleQuantity < UpgradeSupport.GBasicGBGlobal_definst.GB.StringToInteger(.Item(ColIQte).Value)) Then
							.Item(ColQte).Value = .Item(ColIQte).Value
							ArticleQuantity = UpgradeSupport.GBasicGBGlobal_definst.GB.StringToInteger(.Item(ColQte).Value)
						End If
					ElseIf Len(.Item(ColQte).Value) > 4 Then 
						.Item(ColQte).Value = VB.Left(.Item(ColQte).Value, 4)
						ArticleQuantity = UpgradeSupport.GBasicGBGlobal_definst.GB.StringToInteger(.Item(ColQte).Value)
					End If
				Else
					ArticleQuantity = 0
				End If
				
				' Ajout du prix et quantité liés
				.Item(ColAmo).Value = (ArticleQuantity * ArticlePrice) * .Item(ColLQte).Value
			End With
			
			Call CalculateLinkPrice()
			
			bReenterCellUpdate = False
		End If
	End Sub
	
	' Calculate the total of the optional Link Ticket
	Private Sub CalculateLinkPrice()
		
		Dim CX As Double
		Dim RowBmk As Integer
		Dim I As Integer
		Dim DblBuf As Double
		
		CX = 0
		' Reads each row's amount through its bookmark. When a cell cannot be read or added, the
		' error is skipped and that row contributes nothing.
		For I = 0 To frmSale.DefInstance.NbOptional - 1
			RowBmk = TDBGridLinkTicket.RowBookmark(I)
			On Error Resume Next
			CX = CX + TDBGridLinkTicket.Columns.Item(ColAmo).CellValue(RowBmk)
			On Error GoTo 0
		Next 
		DblBuf = StringToDouble(frmSale.DefInstance.lblTAmountNoFormat.Text)
		
		' Add LinkTicket Amount
		lblTotalSupp.Text = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(DblBuf + CX)
		' Shown twice: as the supplement total here and as frmSale's large total, which
		' cmdCancel_Click later restores.
		frmSale.DefInstance.lblTAmount.Text = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(DblBuf + CX)
		
	End Sub
	
	''' <summary>
	''' CDbl parses using the current culture. When that fails, Val reads leading digits with "." as
	''' the decimal point, so "12.5x" gives 12.5. If Val also fails, the result is 0.
	''' </summary>
	Private Function StringToDouble(ByVal s As String) As Double
		Try
			StringToDouble = CDbl(s)
		Catch 'If number is not numeric then try DataBase version
			Try
				StringToDouble = Val(s)
			Catch 
				StringToDouble = 0
			End Try
		End Try
	End Function
	Private Sub TDBGridLinkTicket_FetchCellStyle(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles TDBGridLinkTicket.FetchCellStyle
		' Quantity cells are always highlighted as editable; price cells only with the
		' manual-price permission.
		If eventArgs.Col = ColQte Or (eventArgs.Col = ColPri And SSLinkTicketManualPriceAllowed) Then
			eventArgs.CellStyle.BackColor = frmSale.MePurple
		Else
			eventArgs.CellStyle.BackColor = System.Drawing.SystemColors.Control
		End If
	End Sub
	
	Private Sub TDBGridLinkTicket_FormatText(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles TDBGridLinkTicket.FormatText
		If eventArgs.ColIndex = ColPri Or eventArgs.ColIndex = ColAmo Then
			' Only display text is formatted; the stored cell value stays a plain number for the
			' sums.
			eventArgs.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(eventArgs.Value)
		End If
	End Sub
	
	Private Sub TDBGridLinkTicket_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TDBGridLinkTicket.KeyPress
		
		Select Case TDBGridLinkTicket.Col
			Case ColQte
				Select Case eventArgs.KeyChar
					' Digits and backspace pass. Minus is allowed in adjust mode for a sale
					' operation with SAdjSubstractSale, or for a cancel operation with
					' SAdjSubstractCancel; that second case does not check the mode.
					Case "0"c To "9"c, ControlChars.Back
					Case "-"c
						eventArgs.Handled = Not ((GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj AndAlso (GGlobal.SOperation.OperationType = GSale.GDeclaration.EOperation.EOPSale And GGlobal.UI.Cashier.Allow("SAdjSubstractSale"))) Or (GGlobal.SOperation.OperationType = GSale.GDeclaration.EOperation.EOPCancel And GGlobal.UI.Cashier.Allow("SAdjSubstractCancel")))
					Case Else
						eventArgs.Handled = True
				End Select
			Case ColPri
				Select Case eventArgs.KeyChar
					' Both "." and "," are accepted as the decimal separator, and StringToDouble
					' parses either form.
					Case "0"c To "9"c, ControlChars.Back, "."c
					Case ","c
					Case "-"c
						eventArgs.Handled = Not GGlobal.UI.Cashier.Allow("SSNegativeTariff")
					Case Else
						eventArgs.Handled = True
				End Select
			Case Else
				' Keys typed in any other column are swallowed, making those columns read-only
				' from the keyboard.
				eventArgs.Handled = True
		End Select
	End Sub
	
	Private Sub LoadMessage()
		' Column captions and button texts come from message group 13, so they follow the loaded
		' message language.
		TDBGridLinkTicket.Columns.Item(ColQte).Caption = GGlobal.MMessage.FindMessage(13, ELabel.EmnuQuantity)
		TDBGridLinkTicket.Columns.Item(ColTic).Caption = GGlobal.MMessage.FindMessage(13, ELabel.EmnuTicket)
		TDBGridLinkTicket.Columns.Item(ColLbl).Caption = GGlobal.MMessage.FindMessage(13, ELabel.EmnuLabel)
		TDBGridLinkTicket.Columns.Item(ColPri).Caption = GGlobal.MMessage.FindMessage(13, ELabel.EmnuUnitPrice)
		TDBGridLinkTicket.Columns.Item(ColAmo).Caption = GGlobal.MMessage.FindMessage(13, ELabel.EmnuAmount)
		fraAmount.Text = GGlobal.MMessage.FindMessage(13, ELabel.EmnuTotalSupp)
		
		cmdOk.Text = GGlobal.MMessage.FindMessage(13, ELabel.EmnuOk)
		cmdCancel.Text = GGlobal.MMessage.FindMessage(13, ELabel.EmnuCancel)
	End Sub
End Class
