' Lets the user edit a sale configuration and then save or discard it: it assigns ticket tapes to
' function keys and to the other-tapes list, and copies dialog controls into SConfig. The
' other-tapes list and the new-tape combo share a text format that ends "#code,mask", and list
' entries also carry "@other". TapeInLabel parses that format for DoNewTape and SaveTapeConfig.
' SaveTapeConfig must run before SConfig is saved so the tapes in MTape.Tapes hold the edited
' codes. Keyboard previews change SConfig.CutKeyDisplay only for the time of the redraw, and the
' setting is committed at save.
Partial Friend Class frmConfig
	Inherits System.Windows.Forms.Form
    Private Sub TapeInLabel(ByVal Label As String, ByRef Code As Short, ByRef Mask As Short, Optional ByRef TapeOther As String = "")
        Dim CodeStart, CodeStop, OtherStart As Short
		Code = 0
		Mask = 0
		TapeOther = ""
		CodeStart = InStr(1, Label, "#")
		CodeStop = InStr(1, Label, ",")
		OtherStart = InStr(1, Label, "@")
		If CodeStart <> 0 And CodeStop <> 0 And OtherStart <> 0 Then
            Code = GBasicGBGlobal_definst.GB.StringToInteger(Mid(Label, CodeStart + 1, (Len(Label) - (CodeStop - 1))))
            Mask = GBasicGBGlobal_definst.GB.StringToInteger(Mid(Label, CodeStop + 1, Len(Label)))
            TapeOther = Mid(Label, OtherStart + 1, Len(Label) - (OtherStart + 1 + (CodeStop - CodeStart + 1)))
		End If
	End Sub
	Private Sub cboNewTape_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboNewTape.SelectionChangeCommitted
		' The guard stops the swap from running while the form is still filling its controls.
		If bComponentsLoaded Then
			DoNewTape()
		End If
	End Sub
	''' <summary>
	''' Swaps tapes. The tape chosen in cboNewTape is written into the selected lstTapeOther entry,
	''' and the tape that entry held goes back into the combo as an available choice.
	''' </summary>
	Private Sub DoNewTape()
        Dim LabelOther, LabelNew As String
        Dim CodeOther, MaskOther As Short
        Dim TapeOther As String = ""
        Dim TapeToDel As String = ""
        Dim nCodeToDel As Short = 0
		Dim nMaskToDel As Short = 0
		Dim CodeStart, CodeStop As Short
		' Does nothing unless an entry in the other-tapes list is selected.
		If Me.lstTapeOther.SelectedIndex >= 0 Then
			LabelNew = Trim(Microsoft.VisualBasic.Compatibility.VB6.GetItemString(cboNewTape, cboNewTape.SelectedIndex))
			If LabelNew <> "" Then
				CodeStart = InStr(1, LabelNew, "#")
				CodeStop = InStr(1, LabelNew, ",")
				' Combo entries have no "@" part, so the code and mask are parsed here and not
				' through TapeInLabel. A blank or unparsable choice leaves code 0 and mask 0.
				If CodeStart <> 0 And CodeStop <> 0 Then
                    nCodeToDel = GBasicGBGlobal_definst.GB.StringToInteger(Mid(LabelNew, CodeStart + 1, Len(LabelNew) - (CodeStop - 1)))
                    nMaskToDel = GBasicGBGlobal_definst.GB.StringToInteger(Mid(LabelNew, CodeStop + 1, Len(LabelNew)))
				End If
			End If
			LabelOther = Trim(Microsoft.VisualBasic.Compatibility.VB6.GetItemString(lstTapeOther, lstTapeOther.SelectedIndex))
			' Captures the code, mask and other part that the entry holds now, before its text is
			' rewritten, so that tape can be offered again below.
			TapeInLabel(LabelOther, CodeOther, MaskOther, TapeOther)
			If FindLabelTape(nCodeToDel, nMaskToDel, False, TapeToDel) Then
				CodeStart = InStr(1, LabelOther, "[")
                ' Rebuilds the entry as a name padded to 52 characters, the tape name in brackets
                ' padded to 52, then "@other#code,mask", so TapeInLabel can read it back at save.
                LabelOther = GBasicGBGlobal_definst.GB.Tabul(Mid(LabelOther, 1, Len(LabelOther) - (CodeStart - 1)), 52) & GBasicGBGlobal_definst.GB.Tabul("[" & TapeToDel & "]", 52) & "@" & TapeOther & "#" & CStr(nCodeToDel) & "," & CStr(nMaskToDel)
				Microsoft.VisualBasic.Compatibility.VB6.SetItemString(lstTapeOther, lstTapeOther.SelectedIndex, LabelOther)
			Else
				' With no tape found, only the first 52 characters remain. This drops the tape
				' part, so TapeInLabel later returns code 0 and mask 0 for it.
				LabelOther = Mid(LabelOther, 1, 52)
				Microsoft.VisualBasic.Compatibility.VB6.SetItemString(lstTapeOther, lstTapeOther.SelectedIndex, LabelOther)
			End If
			' Assigning the item to itself makes the ListBox redraw the changed text.
			lstTapeOther.Items.Item(lstTapeOther.SelectedIndex) = lstTapeOther.Items.Item(lstTapeOther.SelectedIndex)
			lstTapeOther.Refresh()
			' The chosen tape is now used by the list entry, so it leaves the combo.
			If LabelNew <> "" Then
				cboNewTape.Items.RemoveAt(cboNewTape.SelectedIndex)
			End If
			' The tape the entry held before is added back to the combo in the combo's
			' "name#code,mask" format.
			If FindLabelTape(CodeOther, MaskOther, True, TapeToDel) Then
                cboNewTape.Items.Add(GBasicGBGlobal_definst.GB.Tabul(TapeToDel, 52) & "#" & CStr(CodeOther) & "," & CStr(MaskOther))
				cboNewTape.Refresh()
			End If
		End If
	End Sub
	''' <summary>
	''' Writes the codes and masks parsed from lstTapeOther back into MTape.Tapes.
	''' </summary>
	Private Sub SaveTapeConfig()
		Dim tap As GTape
		Dim i, MaxRef As Short
		Dim nCode, nMask, nFirst As Short
		Dim strCaption, strOther As String
		MaxRef = MTape.Tapes.Count
		' nFirst is the 1-based position of the first tape that IsTapeConfig accepts. It stays 0
		' if there is none.
		For i = 1 To MaxRef
			tap = MTape.Tapes.Item(i)
			If IsTapeConfig(tap) Then
				nFirst = i
				Exit For
			End If
		Next 
		MaxRef = lstTapeOther.Items.Count - 1
		For i = 0 To MaxRef
			' ItemData holds each entry's offset from that first tape. With nFirst 3 and ItemData
			' 2, the tape written is Tapes.Item(5).
			tap = MTape.Tapes.Item(Microsoft.VisualBasic.Compatibility.VB6.GetItemData(lstTapeOther, i) + nFirst)
			strCaption = Microsoft.VisualBasic.Compatibility.VB6.GetItemString(lstTapeOther, i)
			strOther = ""
			TapeInLabel(strCaption, nCode, nMask, strOther)
			tap.Code = nCode
			tap.Mask = nMask
		Next 
	End Sub
	Private Sub optCode_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optCode.CheckedChanged
		If bComponentsLoaded Then
            If eventSender.Checked Then
                ' The real setting is saved and restored around LoadKeyboard, so the key buttons
                ' show codes for this preview only. The choice reaches SConfig only in
                ' cmdSave_Click.
                Dim nKeyBoardCutKeyDisplayBackup As ECutKeyDisplay = SConfig.CutKeyDisplay
                SConfig.CutKeyDisplay = ECutKeyDisplay.ECKDCode
                MTape.LoadKeyboard(cmdF, cmdShiftF, cmdCtrlF, cmdAltF)
                SConfig.CutKeyDisplay = nKeyBoardCutKeyDisplayBackup
            End If
		End If
    End Sub
	Private Sub optLabel_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optLabel.CheckedChanged
		If bComponentsLoaded Then
            If eventSender.Checked Then
                ' Same preview as optCode, but with labels on the buttons.
                Dim nKeyBoardCutKeyDisplayBackup As ECutKeyDisplay = SConfig.CutKeyDisplay
                SConfig.CutKeyDisplay = ECutKeyDisplay.ECKDLabel
                MTape.LoadKeyboard(cmdF, cmdShiftF, cmdCtrlF, cmdAltF)
                SConfig.CutKeyDisplay = nKeyBoardCutKeyDisplayBackup
			End If
		End If
	End Sub
	Private Sub chkValidity_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkValidity.CheckStateChanged
		If bComponentsLoaded Then
			' The second option can only be set while validity printing is enabled.
			If chkValidity.Checked Then
				chkAuFilDeLEau.Enabled = True
			Else
				chkAuFilDeLEau.Enabled = False
			End If
		End If
	End Sub
	''' <summary>
	''' Lets the user pick a ticket for a function key. The dialog result and the fields nSelTyp and
	''' strSelAllocation go to MsajTape with the button, its index and the modifier mask.
	''' </summary>
	Private Sub Do_XXXX_F_Click(ByRef cmd As System.Windows.Forms.Button, ByRef Index As Short, ByRef Mask As Short)
		Dim fltTicket As New frmListTicket
		Dim bok As DialogResult
		fltTicket.CompanyCode = GcboCompany.BoundText
		bok = fltTicket.ShowDialog
		fltTicket.Dispose()
		If bok = System.Windows.Forms.DialogResult.OK Then
			MsajTape(cmd, Mask, Index, fltTicket.nSelTyp, fltTicket.strSelAllocation)
			fltTicket = Nothing
		End If
	End Sub
    Private Sub cmdF_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdF.Click
        Dim Index As Short = cmdF.GetIndex(eventSender)
        Dim cmd As System.Windows.Forms.Button = cmdF(Index)
        ' Mask values per key set: plain 0, Shift 1, Ctrl 2, Alt 4. The KeyDown handlers below use
        ' the same values.
        Do_XXXX_F_Click(cmd, Index, 0)
    End Sub
    Private Sub cmdShiftF_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdShiftF.Click
        Dim Index As Short = cmdShiftF.GetIndex(eventSender)
        Dim cmd As System.Windows.Forms.Button = cmdShiftF(Index)
        Do_XXXX_F_Click(cmd, Index, 1)
    End Sub
    Private Sub cmdAltF_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAltF.Click
        Dim Index As Short = cmdAltF.GetIndex(eventSender)
        Dim cmd As System.Windows.Forms.Button = cmdAltF(Index)
        Do_XXXX_F_Click(cmd, Index, 4)
    End Sub
    Private Sub cmdCtrlF_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCtrlF.Click
        Dim Index As Short = cmdCtrlF.GetIndex(eventSender)
        Dim cmd As System.Windows.Forms.Button = cmdCtrlF(Index)
        Do_XXXX_F_Click(cmd, Index, 2)
    End Sub
    Private Sub cmdF_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cmdF.KeyDown
        ' 46 is Keys.Delete. Dividing KeyData by &H10000 keeps the modifier bits, so Shift gives
        ' 1, Ctrl 2 and Alt 4, which match the tape masks.
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Index As Short = cmdF.GetIndex(eventSender)
        Dim nyt As New GTape
        ' Only a bare Delete clears the key. The tape is removed from the collection under the key
        ' made of its code and then its mask, so code 12 with mask 0 gives "120". Trim drops the
        ' leading space that Str puts before positive numbers.
        If KeyCode = 46 And Shift = 0 Then
            cmdF.Item(Index).Text = ""
            If MTape.FindTape(Index, 0, nyt) Then
                MTape.Tapes.Remove(Trim(Str(nyt.Code)) & Trim(Str(nyt.Mask)))
            End If
            Shift = 0
        End If
    End Sub
    Private Sub cmdShiftF_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cmdShiftF.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Index As Short = cmdShiftF.GetIndex(eventSender)
        Dim nyt As New GTape
        If KeyCode = 46 And Shift = 0 Then
            cmdShiftF.Item(Index).Text = ""
            If MTape.FindTape(Index, 1, nyt) Then
                MTape.Tapes.Remove(Trim(Str(nyt.Code)) & Trim(Str(nyt.Mask)))
            End If
            Shift = 0
        End If
    End Sub
    Private Sub cmdAltF_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cmdAltF.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Index As Short = cmdAltF.GetIndex(eventSender)
        Dim nyt As New GTape
        If KeyCode = 46 And Shift = 0 Then
            cmdAltF.Item(Index).Text = ""
            If MTape.FindTape(Index, 4, nyt) Then
                MTape.Tapes.Remove(Trim(Str(nyt.Code)) & Trim(Str(nyt.Mask)))
            End If
            Shift = 0
        End If
    End Sub
    Private Sub cmdCtrlF_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cmdCtrlF.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Index As Short = cmdCtrlF.GetIndex(eventSender)
        Dim nyt As New GTape
        If KeyCode = 46 And Shift = 0 Then
            cmdCtrlF.Item(Index).Text = ""
            If MTape.FindTape(Index, 2, nyt) Then
                MTape.Tapes.Remove(Trim(Str(nyt.Code)) & Trim(Str(nyt.Mask)))
            End If
            Shift = 0
        End If
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Closes without writing anything. Tape edits made here stay in MTape.Tapes unless the
        ' save path ran SaveTapeConfig.
        Me.Close()
    End Sub
	''' <summary>
	''' Removes the most specific saved configuration and reloads from the next level. If the
	''' cashier's user file exists, only that file is deleted, and the reload uses the cash desk
	''' model file if there is one, otherwise GUISale.ini. If there is no user file, the model file
	''' is deleted and GUISale.ini is reloaded.
	''' </summary>
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		On Error GoTo CmdDelete_ClickErr
		Dim strFile, strIniFile As String
		Dim i As Short
		Dim strTitle As String
		Dim strQuestion As String
		
		strTitle = MMessage.FindMessage(21, 30)
		strQuestion = MMessage.FindMessage(21, 29)
		
		' The reset runs only when the answer equals MsgBoxResult.Yes.
		i = GUI.GMessageBox.Question(strTitle, strQuestion, MsgBoxStyle.OkOnly)
		If i = MsgBoxResult.Yes Then
			' Path layout is GLocalPath\LocalIni\<season>\GUISale\<company>\User\<cashier>.ini.
			strFile = GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale\" & UI.CompanyCode.Value & "\User\" & UI.Cashier.Code.Value & ".ini"
			If Dir(strFile) <> "" Then
				Kill(strFile)
				' This existence check builds the path from GSL.SCashState.CashDeskModelCode, but
				' the file loaded is named from UI.CashDeskModel.Code.
				strFile = GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale\" & UI.CompanyCode.Value & "\CashDeskModel\" & GSaleGSLGlobal_definst.GSL.SCashState.CashDeskModelCode.Value & ".ini"
				If Dir(strFile) <> "" Then
					strIniFile = UI.CashDeskModel.Code.Value & ".ini"
				Else
					strIniFile = "GUISale.ini"
				End If
			Else
				strFile = GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale\" & UI.CompanyCode.Value & "\CashDeskModel\" & UI.CashDeskModel.Code.Value & ".ini"
				If Dir(strFile) <> "" Then
					Kill(strFile)
				End If
				strIniFile = "GUISale.ini"
			End If
			SConfig.LoadSConfig(strIniFile)
			Me.Close()
		End If
		Exit Sub
		
' Errors end the handler with no message, and the form stays open.
CmdDelete_ClickErr: 
		Exit Sub
	End Sub
	Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
		' Any error is reported and ends the save, leaving the dialog open.
		On Error GoTo CmdSave_ClickErr
		Dim strFile As String
		Dim strAlwaysCaption As String
        Dim iRep As Boolean = True
	
		Dim dlg As frmSaveConfig

		' Tape codes are written back before SConfig is filled, so the save covers the keyboard
		' edits.
		SaveTapeConfig()
		SConfig.DefaultContractCustomer = GCboDefaultContractCustomer.BoundText

        SConfig.DefaultPriceGroup = GcboDefaultPriceGroup.BoundText
        SConfig.DefaultUnit = GcboDefaultUnit.BoundText
        SConfig.DefaultDeposit = chkDeposit.Checked
        
		' An empty ticket quantity means 0 and an empty transaction count means -1. Text that is
		' not numeric makes CInt raise an error, which goes to the message handler and stops the
		' save.
		If GMskTicketQuantity.Text = "" Then
			SConfig.TicketQuantity = 0
		Else
			SConfig.TicketQuantity = CInt(GMskTicketQuantity.Text)
		End If
		If GMskTrans.Text = "" Then
			SConfig.NumberTransaction = -1
		Else
			SConfig.NumberTransaction = CInt(GMskTrans.Text)
		End If
		' If neither option is checked, GridScroll keeps its earlier value. The same holds for the
		' operation-count and cut-key option pairs below.
		If optHigh.Checked Then
			SConfig.GridScroll = EGridScroll.EGSTop
		End If
		If optLow.Checked Then
			SConfig.GridScroll = EGridScroll.EGSBottom
		End If
		SConfig.AuFilDeLEau = chkAuFilDeLEau.Checked
		SConfig.DuplicataAfterTickets = chkDuplicataAfterTickets.Checked
        SConfig.CancelLinkTicketWithMainTicket = chkCancelLinkTicketWithMainTicket.Checked
		SConfig.Automatic = chkAuto.Checked
		SConfig.TurnOver = chkCA.Checked
		SConfig.ChoiceSupport = chkChoiceSupport.Checked
		SConfig.LinkTicket = chkLinkTicket.Checked
		SConfig.Folder = chkFolder.Checked
		SConfig.PrintEnabled = chkValidity.Checked
		If cboIQuality.SelectedIndex = 0 Then
			SConfig.InvoicingPrintingQuality = EInvoicingReportType.EIRTNormalQuality
		Else
			SConfig.InvoicingPrintingQuality = EInvoicingReportType.EIRTSmallSize
		End If
		SConfig.AutomaticInvoicing = ChkInvoicing.Checked
		SConfig.InvoicingWithKCNum = chkInvoicingWithKCNum.Checked
		SConfig.Change = chkChange.Checked
		SConfig.AllowUpdateClient = chkAllowUpdateClient.Checked
		SConfig.AllowCreateClient = chkAllowCreateClient.Checked
		If optOneOperation.Checked Then
			SConfig.NumOperationByClient = ENumberOperationByClient.ENOBCOneOperation
		End If
		If optSeveralOperation.Checked Then
			SConfig.NumOperationByClient = ENumberOperationByClient.ENOBCSeveralOperation
		End If
		If optCode.Checked Then
			SConfig.CutKeyDisplay = ECutKeyDisplay.ECKDCode
		End If
		If optLabel.Checked Then
			SConfig.CutKeyDisplay = ECutKeyDisplay.ECKDLabel
		End If
		' Times that are not valid fall back to 23:59:59 for the next-day hour and 00:00:00 for
		' the cancel time.
		If Not IsDate(mskHour.Text) Then
			SConfig.TomorrowHour = "23:59:59"
		Else
			SConfig.TomorrowHour = mskHour.Text
		End If
		SConfig.AutoReturn = ChkReturn.Checked
		If Not IsDate(mskTime.Text) Then
			SConfig.CancelTime = "00:00:00"
        Else
            SConfig.CancelTime = mskTime.Text
        End If
        ' Val returns 0 for an empty or non-numeric field, so the copy count is forced to at least
        ' 1.
        SConfig.InvoicingCopies = CInt(Val(GMskInvoicingCopies.Text))
		If SConfig.InvoicingCopies <= 0 Then SConfig.InvoicingCopies = 1
        SConfig.InvoicingPrintDirect = chkInvoicingPrintDirect.Checked
		strFile = GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale\" & UI.CompanyCode.Value
        Call GBasicGBGlobal_definst.GB.MakeDirectory((strFile))
		' Without ConfigFromGD, the user picks the target name. GUISale.ini is saved without
		' touching these folders. The model's own name goes under CashDeskModel, and any other
		' name is stored as User\<cashier>.ini. An existing file there is deleted first.
		If Not ConfigFromGD Then
			dlg = New frmSaveConfig
			dlg.ShowDialog()
			If Not dlg.Cancel Then
                If dlg.FileName <> "GUISale.ini" Then

                    If dlg.FileName = UI.CashDeskModel.Code.Value & ".ini" Then
                        strFile = strFile & "\CashDeskModel\"
                        Call GBasicGBGlobal_definst.GB.MakeDirectory((strFile))
                        strFile = strFile & UI.CashDeskModel.Code.Value & ".ini"
                    Else
                        strFile = strFile & "\User\"
                        Call GBasicGBGlobal_definst.GB.MakeDirectory((strFile))
                        strFile = strFile & UI.Cashier.Code.Value & ".ini"
                    End If

                    If Dir(strFile) <> "" Then
                        Kill(strFile)
                    End If
                End If
                ' SaveSConfig gets only the chosen file name. The form closes only when it reports
                ' success, so a failed save leaves the dialog open.
                iRep = SConfig.SaveSConfig(dlg.FileName)
				If iRep Then
					' When the cash desk model locks the contract customer, a non-blank default is
					' passed to the sale form at once.
					If UI.CashDeskModel.LockContractCustomer.Value And Trim(SConfig.DefaultContractCustomer) <> "" Then
                        frmSale.DefInstance.LockedContractCustomer = SConfig.DefaultContractCustomer
					End If
					Me.Close()
				End If
			End If
			dlg.Dispose()
		Else
			' With ConfigFromGD, the target follows GGlobal.GDCDMCode. If it is non-empty, the
			' file is replaced with the model file; if it is empty, the save goes to GUISale.ini.
			If GGlobal.GDCDMCode.Value <> "" Then
				strFile = strFile & "\CashDeskModel\"
				If Not System.IO.Directory.Exists(strFile) Then
					MkDir(strFile)
				End If
				strFile = strFile & UI.CashDeskModel.Code.Value & ".ini"
				If Dir(strFile) <> "" Then
					Kill(strFile)
				End If
				strAlwaysCaption = UI.CashDeskModel.Code.Value & ".ini"
			Else
				strAlwaysCaption = "GUISale.ini"
			End If
			
            iRep = SConfig.SaveSConfig(strAlwaysCaption)
			If iRep Then
				Me.Close()
			End If
		End If
		Exit Sub
		
CmdSave_ClickErr: 
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
	End Sub
End Class
