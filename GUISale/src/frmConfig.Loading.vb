' Opens a settings form and fills it from stored configuration. On load it initialises and reads
' GGlobal.SConfig, sets every caption through LoadMessage, and builds the SQL for four data-bound
' combos (default unit, price group, contract customer, company). Those combos read either the
' cash-desk-model tables (TmpCDM*) or the base tables, depending on ConfigFromGD and GDCDMCode. It
' then copies each setting into its control and builds two key lists from GGlobal.MTape.Tapes and
' the TapeOther table: assigned keys in lstTapeOther and free keys in cboNewTape, with
' DelTapeInList keeping the two apart. MsajTape moves an allocation from one key to another inside
' the same Tapes collection, and closing the form releases the four combos' connections.
Imports Microsoft.VisualBasic.Compatibility
Imports GData.GDeclaration
Imports GDevice.GTickets
Imports GSDControl
Imports GBasicCS
Imports GBasic
Imports GDevice
Imports GData
Imports UpgradeSupport

Partial Friend Class frmConfig
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Each value is a message number passed to FindMessage in the EUISDConfig domain. Members
	''' without a value count on from the previous one, so EchkInvoicing = 42 makes ETab3 43, and
	''' ESmallSize = 68 makes EchkInvoicingWithKCNum 71. Inserting a member shifts every later
	''' number up to the next explicit value, so each later caption would show a different message.
	''' </summary>
	Private Enum ELabel
		EmnuTitle1 = 0
		ETab0 = 1
		ETab1
		ETab2
		EPrint
		EDisplay
		EDefault
		EValidity
        EAuFilDeLEau
		EPos
		EHigh
		ELow
		ENbTrans
		ECA
		EmnuTitle2
		EUnit
		EListTape
		ENewTape
		EmnuSave
		EmnuCancel
		EmnuDelete
		ETapesF
		EShift
		ECtrl
		EAlt
		EValid
		ELinkTicket
		ETicketQuantity
		ECompany
		ETitleBox1
		EMBQuestion1
		EPriceGroup
		EmnuTitle3
		ERepayment
		EAUTO
		ElblContractCustomer
		''' <summary>
		''' The explicit 40 leaves 36 to 39 unused, and EchkInvoicing = 42 below skips 41.
		''' </summary>
		EchkFolder = 40
		EchkInvoicing = 42
		ETab3
		EfraTomorrow
        ElblFrom
        ElblHour
		EchkReturn
		EfraCancel
        ElblTime
		EchkChange
		EchkAllowUpdateClient
		EfraTransChange
        EfraInvoicing
        ElblInvoicingSizeQuality
        ElblTransAutoAD
        EOneOperation
        ESeveralOperation
        EchkInvoicingPrintDirect
        ElblInvoicingCopies
        ECutKeyDisplay
        EoptCode
        EoptLabel
        EchkAllowCreateClient
        EchkDeposit
        EchkChoiceSupport
        EA4NormalQuality
        ''' <summary>
        ''' The explicit 68 skips 67, so EA4NormalQuality is 66 while ESmallSize is 68.
        ''' </summary>
        ESmallSize = 68
        EchkDuplicataAfterTickets
        EchkCancelLinkTicketWithMainTicket
        EchkInvoicingWithKCNum
	End Enum

    ''' <summary>
    ''' The order of steps matters: configuration must be loaded before any control is filled from
    ''' SConfig. LoadMessage must run before cboIQuality.SelectedIndex is set, because LoadMessage
    ''' adds the only two items that the indexes 0 and 1 refer to.
    ''' </summary>
    Private Sub frmConfig_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim tSQCompany As String
        Dim tSQLUnit As String
        Dim tSQLPriceGroup As String
        Dim tSQLContractCustomer As String
        Dim MS As String
        Dim AS_Renamed As DAO.Recordset
        Dim NbFF As Short
        Dim RecVariant As Integer
        Dim LabelTape As String
        Dim LabelLetter As String = ""
        Dim T As GTape
        Dim NumEnr As Boolean
        Dim MMessage As New GBasic.GMessage
        Dim mOneTapeFound As Boolean
        Dim mStartConfigNumTape As Short
        Dim B As GBasic.GBBoolean

        bComponentsLoaded = True
        ' The form is fixed at 800 wide and the tab control is stretched across the whole client
        ' area.
        Me.Width = 800
        SSTabConfig.Left = 0
        SSTabConfig.Width = Me.ClientRectangle.Width

        ' FormatKeyboard and, further down, LoadKeyboard both receive the same four button arrays,
        ' for plain, Shift, Ctrl and Alt keys.
        GGlobal.MTape.FormatKeyboard(fraKeyboard, lblTapesF, cmdF, cmdShiftF, cmdCtrlF, cmdAltF)

        ' If from PC Sale Locked normal services
        If Not ConfigFromGD Then
            ' Runs only when the form is not opened with ConfigFromGD. It can disable Save and
            ' Delete before anything else is loaded.
            AllowServices()
        End If

        ' Charge les params généraux : fichier, bases, config caisse
        NumEnr = GGlobal.SConfig.Init(ConnectName)
        ' LoadSConfig runs only when Init returned True. NumEnr is reused afterwards as a scratch
        ' result by the queries below.
        If NumEnr Then
            NumEnr = GGlobal.SConfig.LoadSConfig(ConnectName)
        End If

        LoadMessage()

        ' Chargement de la combo des forfaits
        tSQLUnit = " SELECT LTRIM(rtrim(Code)) AS tCode,Code+' '+Label AS CodeLabel"
        ' tCode is the trimmed code and is the column the combo binds to, so BoundText values
        ' assigned later must be trimmed codes too.
        tSQLUnit = tSQLUnit & " FROM Unit"
        tSQLUnit = tSQLUnit & " WHERE CompanyCode" & UI.CompanyCode.VBtoSQLEgal
        tSQLUnit = tSQLUnit & " ORDER BY Code"

        GcboDefaultUnit.DSN = GD.DSN
        GcboDefaultUnit.SQL = tSQLUnit
        GcboDefaultUnit.BoundColumn = "tCode"
        GcboDefaultUnit.ListField = "CodeLabel"

        ' Chargement de la combo des groupes tarifaires
        B = New GBasic.GBBoolean
        B.Value = False
        ' And binds tighter than Or, so this reads (ConfigFromGD And code not empty) Or Not
        ' ConfigFromGD. The ElseIf covers the remaining case, ConfigFromGD with an empty code, so
        ' one of the two queries is always built.
        If ConfigFromGD And GGlobal.GDCDMCode.Value <> "" Or Not ConfigFromGD Then
            tSQLPriceGroup = " SELECT LTRIM(rtrim(PriceGroup_Code)) AS tCode,PriceGroup_Code+' '+PriceGroup_Label AS CodeLabel"
            tSQLPriceGroup = tSQLPriceGroup & " FROM TmpCDMPriceGroup"
            tSQLPriceGroup = tSQLPriceGroup & " WHERE PriceGroup_CompanyCode" & SOperation.TicketCompanyCode.VBtoSQLEgal
            ' VBtoSQLDiff supplies the comparison that leaves the reserved price group out of the
            ' list, while each VBtoSQLEgal supplies an equality comparison with its value.
            tSQLPriceGroup = tSQLPriceGroup & " And PriceGroup_Code" & GD.ReservedPriceGroup.VBtoSQLDiff
            tSQLPriceGroup = tSQLPriceGroup & " AND CashDeskModel_CompanyCode" & UI.CashDeskModel.CompanyCode.VBtoSQLEgal
            tSQLPriceGroup = tSQLPriceGroup & " AND CashDeskModel_Code" & UI.CashDeskModel.Code.VBtoSQLEgal
            ' B stays False, so only price groups whose PriceGroup_Loyalty equals False are
            ' listed; the literal is produced for the database type in GD.BaseType.
            tSQLPriceGroup = tSQLPriceGroup & " AND PriceGroup_Loyalty=" & B.VBtoSQL(GD.BaseType)
            tSQLPriceGroup = tSQLPriceGroup & " ORDER BY PriceGroup_Code"
        ElseIf ConfigFromGD And GGlobal.GDCDMCode.Value = "" Then
            ' Without a cash desk model code, the price groups come straight from the PriceGroup
            ' table, filtered by the ticket company and with the reserved group excluded, and
            ' there is no loyalty filter.
            tSQLPriceGroup = " SELECT lTRIM(rtrim(Code)) AS tCode,Code+' '+Label AS CodeLabel"
            tSQLPriceGroup = tSQLPriceGroup & " FROM PriceGroup"
            tSQLPriceGroup = tSQLPriceGroup & " WHERE CompanyCode" & GGlobal.SOperation.TicketCompanyCode.VBtoSQLEgal
            tSQLPriceGroup = tSQLPriceGroup & " AND Code" & GD.ReservedPriceGroup.VBtoSQLDiff
            tSQLPriceGroup = tSQLPriceGroup & " ORDER BY Code"
        End If

        ' Charge la combo PriceGroup
        GcboDefaultPriceGroup.DSN = GD.DSN
        GcboDefaultPriceGroup.SQL = tSQLPriceGroup
        GcboDefaultPriceGroup.BoundColumn = "tCode"
        GcboDefaultPriceGroup.ListField = "CodeLabel"

        'Initialisation de la combo ContractCustomer
        If ConfigFromGD And GGlobal.GDCDMCode.Value <> "" Or Not ConfigFromGD Then
            tSQLContractCustomer = " SELECT LTRIM(rtrim(ContractCustomer_Code)) AS tCode,ContractCustomer_Code+' '+ContractCustomer_Name AS CodeName"
            tSQLContractCustomer = tSQLContractCustomer & " FROM TmpCDMContractCustomer"
            tSQLContractCustomer = tSQLContractCustomer & " WHERE ContractCustomer_CompanyCode" & SOperation.TicketCompanyCode.VBtoSQLEgal
            tSQLContractCustomer = tSQLContractCustomer & " AND CashDeskModel_CompanyCode" & UI.CashDeskModel.CompanyCode.VBtoSQLEgal
            tSQLContractCustomer = tSQLContractCustomer & " AND CashDeskModel_Code" & UI.CashDeskModel.Code.VBtoSQLEgal
            tSQLContractCustomer = tSQLContractCustomer & " ORDER BY"
            ' The company's B2BOrderBy setting decides whether contract customers are listed by
            ' code or by name, in both query branches.
            If UI.Company.B2BOrderBy = EOrderContractCustomer.EOCCCode Then
                tSQLContractCustomer = tSQLContractCustomer & " ContractCustomer_Code"
            Else
                tSQLContractCustomer = tSQLContractCustomer & " ContractCustomer_Name"
            End If
        ElseIf ConfigFromGD And GGlobal.GDCDMCode.Value = "" Then
            tSQLContractCustomer = " SELECT LTRIM(rtrim(Code)) AS tCode,Code+' '+Name AS CodeName"
            tSQLContractCustomer = tSQLContractCustomer & " FROM ContractCustomer"
            tSQLContractCustomer = tSQLContractCustomer & " WHERE CompanyCode" & SOperation.TicketCompanyCode.VBtoSQLEgal
            tSQLContractCustomer = tSQLContractCustomer & " ORDER BY"
            If UI.Company.B2BOrderBy = EOrderContractCustomer.EOCCCode Then
                tSQLContractCustomer = tSQLContractCustomer & " Code"
            Else
                tSQLContractCustomer = tSQLContractCustomer & " Name"
            End If
        End If

        ' The display column here is CodeName, not CodeLabel, matching the alias used by both
        ' contract customer queries.
        GCboDefaultContractCustomer.DSN = GD.DSN
        GCboDefaultContractCustomer.SQL = tSQLContractCustomer
        GCboDefaultContractCustomer.BoundColumn = "tCode"
        GCboDefaultContractCustomer.ListField = "CodeName"
        chkDeposit.Checked = GGlobal.SConfig.DefaultDeposit

        ' Charge la combo Company
        If ConfigFromGD And GGlobal.GDCDMCode.Value <> "" Or Not ConfigFromGD Then
            tSQCompany = " SELECT LTRIM(rtrim(Company_Code)) AS tCode,Company_Code+' '+ Company_Name AS CodeName"
            tSQCompany = tSQCompany & " FROM TmpCDMCompany"
            tSQCompany = tSQCompany & " WHERE CashDeskModel_CompanyCode" & UI.CashDeskModel.CompanyCode.VBtoSQLEgal
            tSQCompany = tSQCompany & " AND CashDeskModel_Code" & UI.CashDeskModel.Code.VBtoSQLEgal
            tSQCompany = tSQCompany & " ORDER BY Company_Code"
        ElseIf ConfigFromGD And GGlobal.GDCDMCode.Value = "" Then
            ' In this branch every company is listed, with no filter on a cash desk model.
            tSQCompany = " Select ltrim(rtrim(Code)) as tCode,Code+' '+ Name As CodeName"
            tSQCompany = tSQCompany & " from Company"
            tSQCompany = tSQCompany & " order by Code"
        End If

        GcboCompany.DSN = GD.DSN
        GcboCompany.SQL = tSQCompany
        GcboCompany.BoundColumn = "tCode"
        GcboCompany.ListField = "CodeName"


        ' Charge les option de config
        chkValidity.Checked = GGlobal.SConfig.PrintEnabled
        ' AuFilDeLEau can only be changed when printing is enabled. Otherwise the box is disabled
        ' and its checked state is not loaded from SConfig.
        If chkValidity.Checked Then
            chkAuFilDeLEau.Enabled = True
            chkAuFilDeLEau.Checked = GGlobal.SConfig.AuFilDeLEau
        Else
            chkAuFilDeLEau.Enabled = False
        End If
        chkDuplicataAfterTickets.Checked = GGlobal.SConfig.DuplicataAfterTickets
        ' IIf returns a CheckState, and converting it to Boolean makes Checked True for
        ' CheckState.Checked and False for CheckState.Unchecked.
        chkCancelLinkTicketWithMainTicket.Checked = IIf(GGlobal.SConfig.CancelLinkTicketWithMainTicket, CheckState.Checked, CheckState.Unchecked)
        ' Index 0 is the normal-quality item and index 1 the small-size item, in the order
        ' LoadMessage added them. Any value other than EIRTNormalQuality selects index 1.
        If GGlobal.SConfig.InvoicingPrintingQuality = EInvoicingReportType.EIRTNormalQuality Then
            cboIQuality.SelectedIndex = 0
        Else
            cboIQuality.SelectedIndex = 1
        End If
        ' The two option buttons are always set as a pair, so exactly one is checked: high for
        ' EGSTop, low for any other value.
        If GGlobal.SConfig.GridScroll = EGridScroll.EGSTop Then
            optHigh.Checked = True
            optLow.Checked = False
        Else
            optLow.Checked = True
            optHigh.Checked = False
        End If
        ' A stored value of -1 means no transaction number is set, and it is shown as an empty
        ' field rather than "-1".
        If GGlobal.SConfig.NumberTransaction <> -1 Then
            GMskTrans.Text = CStr(GGlobal.SConfig.NumberTransaction)
        Else
            GMskTrans.Text = ""
        End If
        ChkReturn.Checked = GGlobal.SConfig.AutoReturn

        mskHour.Text = GGlobal.SConfig.TomorrowHour
        chkAuto.Checked = GGlobal.SConfig.Automatic
        ChkInvoicing.Checked = GGlobal.SConfig.AutomaticInvoicing
        chkInvoicingWithKCNum.Checked = GGlobal.SConfig.InvoicingWithKCNum
        chkCA.Checked = GGlobal.SConfig.TurnOver
        chkChoiceSupport.Checked = GGlobal.SConfig.ChoiceSupport
        ' These selections work only because the combos were given their SQL and BoundColumn
        ' above, and they match on the trimmed tCode.
        GcboDefaultUnit.BoundText = GGlobal.SConfig.DefaultUnit
        GcboDefaultPriceGroup.BoundText = GGlobal.SConfig.DefaultPriceGroup
        GCboDefaultContractCustomer.BoundText = GGlobal.SConfig.DefaultContractCustomer
        chkLinkTicket.Checked = GGlobal.SConfig.LinkTicket

        'Load Folder checkbox status
        chkFolder.Checked = GGlobal.SConfig.Folder

        mskTime.Text = GGlobal.SConfig.CancelTime
        GMskTicketQuantity.Text = CStr(GGlobal.SConfig.TicketQuantity)
        chkChange.Checked = GGlobal.SConfig.Change
        chkAllowUpdateClient.Checked = GGlobal.SConfig.AllowUpdateClient
        chkAllowCreateClient.Checked = GGlobal.SConfig.AllowCreateClient
        If GGlobal.SConfig.NumOperationByClient = ENumberOperationByClient.ENOBCOneOperation Then
            optOneOperation.Checked = True
            optSeveralOperation.Checked = False
        Else
            optSeveralOperation.Checked = True
            optOneOperation.Checked = False
        End If
        If GGlobal.SConfig.CutKeyDisplay = ECutKeyDisplay.ECKDCode Then
            optCode.Checked = True
            optLabel.Checked = False
        Else
            optLabel.Checked = True
            optCode.Checked = False
        End If
        chkInvoicingPrintDirect.Checked = GGlobal.SConfig.InvoicingPrintDirect
        GMskInvoicingCopies.Text = CStr(GGlobal.SConfig.InvoicingCopies)


        ' Charge Config Company
        If GD.NumberOfCompany = 1 Then
            lblCompany.Visible = False
            GcboCompany.Visible = False
        Else
            lblCompany.Visible = True
            GcboCompany.Visible = True
        End If
        GcboCompany.BoundText = UI.CompanyCode.Value

        ' Charge clavier
        GGlobal.MTape.LoadKeyboard(cmdF, cmdShiftF, cmdCtrlF, cmdAltF)

        ' Charge cbo des touches personnalisables
        cboNewTape.Items.Add("")
        MS = "Select KeyCode,Shift,Letter From TapeOther Order By Shift,Letter"
        NumEnr = GGlobal.MDB.ExecuteQueryWithResult(MS, AS_Renamed, RecVariant)
        If NumEnr Then
            ' The rows are read only when RecVariant is non-zero, yet the recordset is closed
            ' whenever the query itself succeeded.
            If RecVariant Then
                Do While Not AS_Renamed.EOF
                    cboNewTape.Items.Add(GBasicGBGlobal_definst.GB.Tabul(Trim(CStr(AS_Renamed.Fields("Letter").Value)), 52) + "#" + Trim(CStr(AS_Renamed.Fields("KeyCode").Value)) + "," + Trim(CStr(AS_Renamed.Fields("Shift").Value)))
                    AS_Renamed.MoveNext()
                Loop
            End If

            AS_Renamed.Close()

        End If

        ' mOneTapeFound stays True until the first configurable tape is met. That tape starts the
        ' EUISDListTapeOther message sequence, and each later one takes the next message, so the
        ' nth configurable tape gets the nth message.
        mOneTapeFound = True
        For NbFF = 1 To GGlobal.MTape.Tapes.Count
            T = CType(GGlobal.MTape.Tapes.Item(NbFF), GTape)
            If IsTapeConfig(T) Then
                If mOneTapeFound Then
                    mOneTapeFound = False
                    mStartConfigNumTape = NbFF
                    NumEnr = GGlobal.MMessage.FindFirstMessage(EUISaleDomain.EUISDListTapeOther, MMessage)
                Else
                    NumEnr = GGlobal.MMessage.FindNextMessage(MMessage)
                End If
                ' If the message list runs out before the tapes do, the remaining tapes are not
                ' listed at all.
                If NumEnr = False Then Exit For
                LabelTape = GBasicGBGlobal_definst.GB.Tabul(Trim(MMessage.Message), 52)

                ' When the tape's key has a TapeOther letter, the line holds the label,
                ' "[letter]", and "@Allocation#Code,Mask". The key is then removed from
                ' cboNewTape, so an assigned key cannot also be offered as free.
                If FindLabelTape(T.Code, T.Mask, False, LabelLetter) Then
                    RecVariant = lstTapeOther.Items.Add(LabelTape & GBasicGBGlobal_definst.GB.Tabul("[" & LabelLetter & "]", 52) & "@" & T.Allocation & "#" & CStr(T.Code) & "," & CStr(T.Mask))
                    DelTapeInList(T.Code, T.Mask)
                Else
                    RecVariant = lstTapeOther.Items.Add(LabelTape)
                End If
                ' ItemData is the tape's position relative to the first configurable tape. If
                ' tapes 3, 4 and 7 are configurable, then mStartConfigNumTape is 3 and they store
                ' 0, 1 and 4.
                Compatibility.VB6.SetItemData(lstTapeOther, RecVariant, NbFF - mStartConfigNumTape)
            End If
        Next

        ' Outside ConfigFromGD, the print frame is usable only when the last recorded operation is
        ' a refund.
        If Not (ConfigFromGD) Then
            'Contrôle automatique
            Dim LastOp As New GSale.GSOperation
            NumEnr = GSaleGSLGlobal_definst.GSL.FindLastOperation(LastOp)
            If LastOp.OperationType = GSale.GDeclaration.EOperation.EORefund Then
                fraPrint.Enabled = True
            Else
                fraPrint.Enabled = False
            End If
        End If

    End Sub


    ''' <summary>
    ''' A tape counts as configurable only when it is of type ETTape and is not bound to ESC, ENTER,
    ''' CTRLENTER or CopyAllVoucherIntoSale. Only such tapes appear in lstTapeOther.
    ''' </summary>
    Private Function IsTapeConfig(ByVal T As GTape) As Boolean
        IsTapeConfig = T.Typ = GTape.ETape.ETTape And T.Allocation <> "ESC" And T.Allocation <> "ENTER" And T.Allocation <> "CTRLENTER" And T.Allocation <> "CopyAllVoucherIntoSale"
    End Function

    'Suppression des touches affectées sur le clavier
    Private Sub DelTapeInList(ByVal Code As Short, ByVal Mask As Short)
        Dim I As Short
        Dim NumKeyS As String
        Dim PosPound As Short
        Dim PosComa As Short
        Dim NumK As Short
        Dim Msk As Short
        ' Charge cbo des touches personnalisables
        For I = cboNewTape.Items.Count - 1 To 0 Step -1
            NumKeyS = Compatibility.VB6.GetItemString(cboNewTape, I)
            PosPound = InStr(1, NumKeyS, "#")
            PosComa = InStr(1, NumKeyS, ",")
            ' Entries without both "#" and "," are left alone, such as the empty first item.
            ' Otherwise the key code is read from the text after "#" and the shift from the text
            ' after ",". Every entry matching both Code and Mask is removed, not just the first.
            If PosPound <> 0 And PosComa <> 0 Then
                NumK = GBasicGBGlobal_definst.GB.StringToInteger(Mid(Trim(NumKeyS), PosPound + 1, Len(Trim(NumKeyS)) - (PosComa - 1)))
                Msk = GBasicGBGlobal_definst.GB.StringToInteger(Mid(Trim(NumKeyS), PosComa + 1, Len(Trim(NumKeyS))))
                If NumK = Code And Msk = Mask Then
                    cboNewTape.Items.RemoveAt(I)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' If the allocation is already on a key in the selected company, that key loses its caption
    ''' and its tape first, so an allocation sits on one key at a time. The clicked key (KeyCode,
    ''' TapeClick) then gets the allocation, either by updating its tape or by creating one.
    ''' </summary>
    Private Sub MsajTape(ByRef cmd As System.Windows.Forms.Button, ByRef TapeClick As Short, ByRef KeyCode As Short, ByRef Typ As Short, ByRef Allocation As String)
        Dim Tap As New GTape
        Dim bOldCaption As System.Windows.Forms.Button

        bOldCaption = Nothing
        If GGlobal.MTape.FindTapeWithAllocation(Allocation, CInt(Typ), CStr(GcboCompany.BoundText), Tap) Then

            ' The mask picks the button array: 0 is plain, 1 Shift, 2 Ctrl and 4 Alt. Any other
            ' mask leaves bOldCaption as Nothing.
            Select Case Tap.Mask
                Case 0
                    bOldCaption = cmdF(Tap.Code)
                Case 1
                    bOldCaption = cmdShiftF(Tap.Code)
                Case 2
                    bOldCaption = cmdCtrlF(Tap.Code)
                Case 4
                    bOldCaption = cmdAltF(Tap.Code)
            End Select

            GGlobal.MTape.SetTapeCaption(bOldCaption, Nothing)
            ' The collection key is the code followed by the mask, with Trim removing the space
            ' Str puts before positive numbers. For example, code 5 with mask 2 gives "52".
            GGlobal.MTape.Tapes.Remove((Trim(Str(Tap.Code)) + Trim(Str(Tap.Mask))))
        End If

        If GGlobal.MTape.FindTape(KeyCode, TapeClick, Tap) Then
            Tap.Allocation = Allocation
            Tap.Section = CStr(GcboCompany.BoundText)
            Tap.Typ = CType(Typ, GTape.ETape)
        Else ' si elle n'existe pas => création sur "case"
            ' A new tape is enabled and stored under the same code-then-mask key that the removal
            ' above uses.
            Tap = New GTape
            Tap.Allocation = Allocation

            Tap.Section = CStr(GcboCompany.BoundText)
            Tap.Typ = CType(Typ, GTape.ETape)
            Tap.Code = KeyCode
            Tap.Mask = TapeClick
            Tap.TEnabled = True
            GGlobal.MTape.Tapes.Add(Tap, Trim(Str(Tap.Code)) & Trim(Str(Tap.Mask)))
        End If

        ' Mis à jour du nouveau clavier
        GGlobal.MTape.SetTapeCaption(cmd, Tap)
    End Sub

    ''' <summary>
    ''' The title and the Delete button depend on which level is being configured: cash desk model
    ''' first, then cash desk, then otherwise. Delete is enabled only in the first two cases, and
    ''' because this runs after AllowServices it sets cmdDelete.Enabled again.
    ''' </summary>
    Private Sub LoadMessage()

        If GGlobal.SConfig.CashDeskModel Then
            Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EmnuTitle3) & " - " & GGlobal.UI.CashDeskModel.Code.Value
            cmdDelete.Enabled = True
        ElseIf GGlobal.SConfig.CashDesk Then
            Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EmnuTitle1) & " - " & GGlobal.UI.Cashier.Code.Value
            cmdDelete.Enabled = True
        Else
            Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EmnuTitle2)
            cmdDelete.Enabled = False
        End If
        'Load SSTabConfig
        SSTabConfig.TabPages(0).Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ETab0)
        SSTabConfig.TabPages(1).Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ETab1)
        SSTabConfig.TabPages(2).Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ETab2)
        SSTabConfig.TabPages(3).Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ETab3)

        ' Affectation des libéllés ÉTAPE 1
        fraPrint.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EPrint)
        fraDisplay.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EDisplay)
        fraDefault.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EDefault)
        fraValidity.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EValidity)
        fraRepayment.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ERepayment)
        chkValidity.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EValid)
        chkAuFilDeLEau.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EAuFilDeLEau)
        chkAuto.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EAUTO)
        ChkInvoicing.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EchkInvoicing)
        lblPos.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EPos)
        optHigh.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EHigh)
        optLow.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ELow)
        lblNbTrans.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ENbTrans)
        chkCA.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ECA)
        chkLinkTicket.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ELinkTicket)
        chkFolder.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EchkFolder)
        lblTicketQuantity.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ETicketQuantity)
        lblUnit.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EUnit)
        lblPriceGroup.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EPriceGroup)
        lblListTape.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EListTape)
        lblNewTape.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ENewTape)

        ' Affectation des libéllés étape 2 (Clavier)
        cmdSave.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EmnuSave)
        cmdCancel.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EmnuCancel)
        cmdDelete.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EmnuDelete)
        lblCompany.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ECompany)
        lblContractCustomer.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ElblContractCustomer)

        ' Affectation des libéllés d'une caisse
        fraTomorrow.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EfraTomorrow)
        lblFrom.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ElblFrom)
        lblHour.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ElblHour)
        ChkReturn.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EchkReturn)

        'Invoicing - chkInvoicingPrintDirect & LblInvoicingCopies
        fraInvoicing.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EfraInvoicing)
        lblInvoicingQuality.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ElblInvoicingSizeQuality)
        chkInvoicingPrintDirect.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EchkInvoicingPrintDirect)
        lblInvoicingCopies.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ElblInvoicingCopies)
        chkInvoicingWithKCNum.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EchkInvoicingWithKCNum)

        ' These two items are only ever added here, so calling LoadMessage a second time would
        ' list each quality twice and shift no indexes.
        cboIQuality.Items.Add(GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EA4NormalQuality))
        cboIQuality.Items.Add(GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ESmallSize))

        fraCancel.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EfraCancel)
        lblTime.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ElblTime)
        fraCutKeyDisplay.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ECutKeyDisplay)
        optCode.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EoptCode)
        optLabel.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EoptLabel)
        fraTransChange.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EfraTransChange)
        chkChange.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EchkChange)
        chkAllowUpdateClient.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EchkAllowUpdateClient)
        chkAllowCreateClient.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EchkAllowCreateClient)
        optOneOperation.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EOneOperation)
        optSeveralOperation.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.ESeveralOperation)
        chkDeposit.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EchkDeposit)
        chkChoiceSupport.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EchkChoiceSupport)
        chkDuplicataAfterTickets.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EchkDuplicataAfterTickets)
        chkCancelLinkTicketWithMainTicket.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDConfig, ELabel.EchkCancelLinkTicketWithMainTicket)

    End Sub

    Private Sub frmConfig_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        ' Errors are ignored, so a failure to close one combo's connection does not stop the
        ' others from closing or raise an error while the form closes. On Error GoTo 0 restores
        ' normal error handling afterwards.
        On Error Resume Next

        GcboDefaultUnit.GConnectClose()
        GcboDefaultPriceGroup.GConnectClose()
        GCboDefaultContractCustomer.GConnectClose()
        GcboCompany.GConnectClose()

        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Looks up the TapeOther letter for a key and returns True only when the query succeeds and
    ''' its count output is exactly 1. Code 0 with Mask 0 returns False at once and leaves Label
    ''' unchanged.
    ''' </summary>
    Private Function FindLabelTape(ByVal Code As Short, ByVal Mask As Short, ByVal Plus As Boolean, ByRef Label As String) As Boolean
        Dim NumEnr As Boolean
        Dim MS As String
        Dim AS_Renamed As DAO.Recordset
        Dim NumField As Integer
        Dim Found As Short
        NumEnr = True

        If Code = 0 And Mask = 0 Then
            Exit Function
        End If
        MS = "SELECT Letter FROM TapeOther WHERE KeyCode=" & CStr(Code) & " AND Shift=" & CStr(Mask)
        NumEnr = GGlobal.MDB.ExecuteQueryWithResult(MS, AS_Renamed, NumField)
        If NumEnr = True Then
            If NumField = 1 Then
                Found = InStr(1, Trim(CStr(AS_Renamed.Fields("Letter").Value)), "+")
                ' With Plus True, the first "+" is kept. With Plus False, it is replaced by a
                ' space, so "Ctrl+F5" becomes "Ctrl F5".
                If Plus Then Found = 0
                If Found Then
                    Label = Mid(Trim(CStr(AS_Renamed.Fields("Letter").Value)), 1, Found - 1) & " "
                    Label = Label & Mid(Trim(CStr(AS_Renamed.Fields("Letter").Value)), Found + 1, Len(Trim(CStr(AS_Renamed.Fields("Letter").Value))))
                Else
                    Label = Trim(CStr(AS_Renamed.Fields("Letter").Value))
                End If
            Else
                NumEnr = False
            End If
            ' The recordset is closed whether or not a letter was taken from it.
            AS_Renamed.Close()
        End If
        FindLabelTape = NumEnr
    End Function

    Private Sub AllowServices()

        ' Save and Delete are disabled only when the cashier holds none of the three update
        ' rights; any one of them keeps both buttons as they are.
        If (Not (UI.Cashier.Allow("SSCashDeskModelConfigurationUpd")) And Not (UI.Cashier.Allow("SSCashDeskConfigurationUpd")) And Not (UI.Cashier.Allow("SSUserConfigurationUpd"))) Then
            cmdSave.Enabled = False
            cmdDelete.Enabled = False
        End If
    End Sub


End Class
