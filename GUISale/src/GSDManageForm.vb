' Keeps a sale context (client, contract customer, voucher and price group) in the public SC
' structure and shows it on controls that the caller supplies and owns. Callers call Init once
' with the controls and the LockContextData, call InitContext to rebuild SC from the last
' operation, the locks and the current client, and call Dispose to detach. InitContext returns
' False and fills SC.ErrorMsg on the first check that fails. After that, user edits come through
' the handlers, which update SC through UpdateB2C, UpdateB2B and UpdatePriceGroup, check the
' fields again and raise ContextChange or VoucherChange. The bRaiseEvent flag stops controls
' filled by code from feeding back into those handlers.
Option Strict Off
Option Explicit On

Imports GSale.GDeclaration
Imports GData.GDeclaration
Imports GGCLient.GDeclaration
Imports GSale.GSLGlobalClass
Imports GBasicCS
Imports GWGCardSystem.GWGCWGClientCard
Imports GData.GDBPackageOption
Imports GBasic.GBDeclaration
Imports GReport.GSSRSReport

Public Class GSDManageForm

    '#### Declarations section ####
    Public Structure SaleContextData
        ''' <summary>
        ''' SC is a structure, so these fields change in place through the public SC field. Nothing
        ''' here validates the fields; InitContext and the handlers keep them consistent.
        ''' </summary>
        Dim B2C As GGCLient.GClient
        Dim B2B As GData.GContractCustomer
        Dim PriceGroup As GData.GPriceGroup
        Dim Voucher As String
        Dim ErrorMsg As String
        ''' <summary>
        ''' A voucher is required only when a contract customer is set and either its
        ''' NumberOfVoucher or its OrderEntry value is set. With no B2B this is False, so no voucher
        ''' is needed.
        ''' </summary>
        Function B2BHasVoucher() As Boolean
            B2BHasVoucher = (Not B2B Is Nothing) AndAlso (B2B.NumberOfVoucher.Value Or B2B.OrderEntry.Value)
        End Function
        ''' <summary>
        ''' The context is valid only when a price group is present. Client, contract customer and
        ''' voucher may all be Nothing or empty.
        ''' </summary>
        Function IsValid() As Boolean
            IsValid = Not PriceGroup Is Nothing
        End Function
        ''' <summary>
        ''' Passes when no voucher is needed, or when a non-empty voucher has been entered. For
        ''' example, a B2B with OrderEntry set and Voucher "" fails.
        ''' </summary>
        Function IsVoucherOK() As Boolean
            IsVoucherOK = (Not B2BHasVoucher()) OrElse Voucher <> ""
        End Function
    End Structure
    ' SC is the current Sale Context (see above)
    Public SC As SaleContextData
    '-- End of the SaleContext Section --

    'Handling section
    Public Event ContextChange()
    ''' <summary>
    ''' Raised only by the voucher text box handler. Every other edit raises ContextChange.
    ''' </summary>
    Public Event VoucherChange()
    ''' <summary>
    ''' Handlers act only while this is True. Code sets it to False before filling controls itself,
    ''' because that filling raises Change or TextChanged events. If InitContext returns early, it
    ''' stays False.
    ''' </summary>
    Private bRaiseEvent As Boolean = False
    'End handling Section

    Public Structure ControlData
        ''' <summary>
        ''' The caller supplies every control. Labels named lblLock* show read-only values, and the
        ''' combos and text box show editable ones.
        ''' </summary>
        Dim lblB2C As Label
        Dim lblLockB2C As Label
        Dim cmdB2C As Button
        Dim lblB2B As Label
        Dim lblLockB2B As Label
        Dim cboB2B As GXCombo.GCombo
        Dim lblVoucher As Label
        Dim lblLockVoucher As Label
        Dim txtVoucher As TextBox
        Dim lblPriceGroup As Label
        Dim lblLockPriceGroup As Label
        Dim cboPriceGroup As GXCombo.GCombo
    End Structure
    '#### End of the declaration section ####

#Region "Invariable Declarations (Criteria, controls, constants)"

    '#### Invariables Declarations ####
    Private MyControls As ControlData

    '#### msgEnum ####
    Public Enum MsgEnum
        ''' <summary>
        ''' Each value is the key passed to FindMessage, starting at 1 and counting up. Inserting or
        ''' reordering members changes which message text is shown.
        ''' </summary>
        NoneSelected = 1
        lblB2C
        lblB2B
        lblPriceGroup
        ECannotSelectB2CBecauseOfLinkedB2B
        EInvalidLockedPriceGroup
        cmdChangeB2C
        lblVoucher
        ErrDateOutOfSeason
        ErrB2CNotAllowedForCashier
        ErrB2BNotAllowedForCashDeskModel
    End Enum

#End Region


#Region "Initialisation Functions"
    '#### Initialisation Functions ####


    Public MyColorSale As Color = Color.Purple
    ''' <summary>
    ''' MyColorSale marks values taken from the sale, MyColorPermission marks locked values, and
    ''' MyColorInvalid marks a locked value the lists reject.
    ''' </summary>
    Public MyColorPermission As Color = Color.Green
    Public MyColorInvalid As Color = Color.Red

    Public Shared Function FindMsg(ByVal msg As MsgEnum) As String
        FindMsg = MMessage.FindMessage(81, msg)
    End Function

    ''' <summary>
    ''' Sets the CanChange flags and may preset SC.B2B. After a B2C sale the client and voucher stay
    ''' editable, and the contract customer is fixed to the current operation's one only when the
    ''' cash desk model locks it and that code is non-empty. After any other operation type the
    ''' voucher and contract customer are fixed, and the contract customer comes from that last
    ''' operation.
    ''' </summary>
    Private Sub InitSaleCurrentContext()
        'First, we init the Current Context with the Current Sale Operation 
        Dim LastOp As New GSale.GSOperation
        GSaleGSLGlobal_definst.GSL.FindLastOperation(LastOp)

        If LastOp.OperationType = DefB2CSale Then
            CanChangeB2C = True
            If UI.CashDeskModel.LockContractCustomer.Value And SOperation.ContractCustomerCode.Value <> "" Then
                CanChangeB2B = False
                SC.B2B = FindB2B(SOperation.CompanyCode.Value, SOperation.ContractCustomerCode.Value)
            Else
                CanChangeB2B = True
            End If
            CanChangeVoucher = True
        Else
            CanChangeVoucher = False
            CanChangeB2C = SConfig.Change
            CanChangeB2B = False
            SC.B2B = FindB2B(LastOp.CompanyCode.Value, LastOp.ContractCustomerCode.Value)
        End If
    End Sub

    ''' <summary>
    ''' Must run before InitContext, because every display and check reads MyControls and LockC.
    ''' Calling Init again adds a second set of handlers.
    ''' </summary>
    Public Sub Init(ByVal Controls As ControlData, ByVal Lock As LockContextData)
        MyControls = Controls
        LockC = Lock

        LoadMessages()
        InitComboB2B()
        InitHandlers()
    End Sub

    Private Sub LoadMessages()
        With MyControls
            .lblB2C.Text = FindMsg(MsgEnum.lblB2C)
            .lblB2B.Text = FindMsg(MsgEnum.lblB2B)
            .lblPriceGroup.Text = FindMsg(MsgEnum.lblPriceGroup)
            .lblVoucher.Text = FindMsg(MsgEnum.lblVoucher)
            .cmdB2C.Text = FindMsg(MsgEnum.cmdChangeB2C)
        End With
    End Sub

    ''' <summary>
    ''' The B2B combo is bound on tCode. Setting BoundText to a code missing from this query's rows
    ''' leaves it empty, and InitContext relies on that to reject a locked contract customer.
    ''' </summary>
    Private Sub InitComboB2B()
        With MyControls.cboB2B
            .DSN = GDataGDGlobal_definst.GD.DSN
            .SQL = GSaleManager.MakeReqContractCustomer()
            .BoundColumn = "tCode"
            .ListField = "CodeName"
        End With
    End Sub

    ''' <summary>
    ''' Detaches the handlers first, so the connections are closed only after the controls have
    ''' stopped calling into this object.
    ''' </summary>
    Public Sub Dispose()
        RemoveHandlers()
        MyControls.cboB2B.GConnectClose()
        MyControls.cboPriceGroup.GConnectClose()
    End Sub
#End Region


#Region "Management Functions"
    '#### Management Functions ####

    Public Function InitContext() As Boolean

        ' Events stay off for the whole rebuild and are switched back on only on the successful
        ' path at the end.
        bRaiseEvent = False
        InitSaleCurrentContext()
        ' Hides every editable and locked control, so only the Display calls below make fields
        ' visible again.
        ResetControls()

        'Next, we init the Current Context with the LockContext if needs be
        With LockC
            If .IsLockedB2C Then
                SC.B2C = .B2C
                DisplayB2C()
            End If

            If .IsLockedB2B Then
                SC.B2B = .B2B
                DisplayB2B()
            End If
        End With

        '- We check the Current Context & recompute it if needs be

        ' Check if B2C is ok for us
        If Not LockC.B2C Is Nothing And Not SMClient.IsClientAllowed Then
            'Display the error and quit
            SC.ErrorMsg = FindMsg(MsgEnum.ErrB2CNotAllowedForCashier)
            InitContext = False
            Exit Function
        End If

        ' When this check fails, the message comes from the global error object that
        ' IsContextClientOK is left to fill.
        If Not LockC.B2C Is Nothing And Not SMClient.IsContextClientOK(LockC.B2C) Then
            'Display the error and quit
            SC.ErrorMsg = GBasicGBGlobal_definst.GB.Error.message.Message
            InitContext = False
            Exit Function
        End If

        ' Check if B2B is ok for us
        If Not LockC.B2B Is Nothing Then
            ' The combo is hidden at this point, but it is still used to check that the locked
            ' code is in the list allowed for this cash desk model.
            MyControls.cboB2B.BoundText = LockC.B2B.Code.Value
            If MyControls.cboB2B.BoundText = "" Then
                MyControls.lblLockB2B.ForeColor = MyColorInvalid
                SC.ErrorMsg = FindMsg(MsgEnum.ErrB2BNotAllowedForCashDeskModel)
                InitContext = False
                Exit Function
            End If
        End If

        ' The calendar check runs only when there is a locked contract customer.
        ' IsContextCustomerOK below is called even when LockC.B2B is Nothing.
        If (Not LockC.B2B Is Nothing) AndAlso Not LockC.B2B.ValidateContractCustomerSale() Then
            SC.ErrorMsg = frmSale.DefInstance.GetMessageContractCustomerOutOfCalendar
            InitContext = False
            Exit Function
        End If

        If Not MGUISale.IsContextCustomerOK(LockC.B2B) Then
            'Display the error and quit
            SC.ErrorMsg = GBasicGBGlobal_definst.GB.Error.message.Message
            InitContext = False
            Exit Function
        End If

        ' Compute the B2C
        ' There is 3 cases
        ' The first case : a B2C is already locked
        '   we only check if he has a B2B - if not OK
        ' The second calse : no B2C is locked but the GetClient set us a B2C
        '   So we pick it up and set the B2B
        ' The third case : no B2C is locked and no client in the sale context
        '   in this case - we already displayed it above
        If Not LockC.B2C Is Nothing Then
            If Not CheckB2CWithLinkedB2B(LockC.B2C) Then
                SC.ErrorMsg = FindMsg(MsgEnum.ECannotSelectB2CBecauseOfLinkedB2B)
                Return False
            End If
        Else
            ' With no locked client, the client already held by the client module is taken over.
            ' Otherwise it is cleared if the client may change, and the call fails if not.
            If CheckB2CWithLinkedB2B(GGCLientGGCGlobal_definst.GGC.Client) Then
                SC.B2C = GGCLientGGCGlobal_definst.GGC.Client
            Else
                If CanChangeB2C Then
                    SC.B2C = Nothing
                Else
                    SC.ErrorMsg = FindMsg(MsgEnum.ECannotSelectB2CBecauseOfLinkedB2B)
                    InitContext = False
                    Exit Function
                End If
            End If
        End If

        DisplayB2C()

        ' When the contract customer is editable, a client's link wins over the lock. A client
        ' linked to C1 therefore replaces a locked C2, and the lock applies only when the client
        ' has no link.
        If CanChangeB2B Then
            If (Not SC.B2C Is Nothing) AndAlso (SC.B2C.ContractCustomer_Code.Value <> "") Then
                SC.B2B = FindB2B(SC.B2C.ContractCustomer_CompanyCode.Value, SC.B2C.ContractCustomer_Code.Value)
            ElseIf LockC.IsLockedB2B Then
                SC.B2B = LockC.B2B
            Else
                SC.B2B = Nothing
            End If
        End If

        ' A voucher from the lock takes priority over the one stored on the current operation. If
        ' no voucher is needed, SC.Voucher keeps its old value here and DisplayVoucher clears it.
        If SC.B2BHasVoucher Then
            If LockC.Voucher <> "" Then
                SC.Voucher = LockC.Voucher
            Else
                SC.Voucher = SOperation.Voucher.Value
            End If
        End If

        ' Redraws the contract customer and voucher, rebuilds the price group list and picks the
        ' price group. This must happen after SC.B2B and SC.Voucher are final.
        UpdateB2B(SC.B2B, True)
        bRaiseEvent = True

        InitContext = True
    End Function

    ''' <summary>
    ''' Refuses a client only when the contract customer is fixed and the client's link differs from
    ''' it. For example, with the contract customer fixed to company 01 code C1, a client linked to
    ''' 01/C1 passes, a client linked to C2 is refused, and a client with no link passes.
    ''' </summary>
    Private Function CheckB2CWithLinkedB2B(ByVal B2C As GGCLient.GClient) As Boolean
        If (B2C Is Nothing) OrElse (B2C.ContractCustomer_Code.Value = "") OrElse CanChangeB2B Then
            'OK its fine - because no linked undeletable Contract Customer
            Return True
        End If

        'Here the Client is linked to the currently selected Contract Customer 
        Return (Not SC.B2B Is Nothing) AndAlso (B2C.ContractCustomer_Code.Value = SC.B2B.Code.Value) And (B2C.ContractCustomer_CompanyCode.Value = SC.B2B.CompanyCode.Value)
    End Function

    ''' <summary>
    ''' A client with a link replaces the B2B, while a client without one leaves it unchanged. When
    ''' B2B is fixed, a client linked to another contract customer is refused, as in InitContext.
    ''' Removing a linked client clears the B2B only when B2B is editable.
    ''' </summary>
    Private Sub UpdateB2C(ByVal NewB2C As GGCLient.GClient)
        ' The previous client is kept so that removing a linked client can be told apart from
        ' removing an unlinked one below.
        Dim oldB2C As GGCLient.GClient = SC.B2C
        If Not CheckB2CWithLinkedB2B(NewB2C) Then
            MsgBox(FindMsg(MsgEnum.ECannotSelectB2CBecauseOfLinkedB2B), MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        SC.B2C = NewB2C
        DisplayB2C()

        If Not (SC.B2C Is Nothing) Then
            If SC.B2C.ContractCustomer_Code.Value <> "" Then
                UpdateB2B(FindB2B(SC.B2C.ContractCustomer_CompanyCode.Value, SC.B2C.ContractCustomer_Code.Value), True)
            End If
        Else
            'here - SC.B2C was removed - removing possibly used B2B 
            If (Not oldB2C Is Nothing) AndAlso (oldB2C.ContractCustomer_Code.Value <> "") AndAlso CanChangeB2B Then
                UpdateB2B(Nothing, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The static guard makes nested calls, for example from control events fired while redrawing,
    ''' return at once. Static locals of an instance method belong to that instance.
    ''' </summary>
    Private Sub UpdateB2B(ByVal NewB2B As GData.GContractCustomer, ByVal bRefresh As Boolean)
        Static impInUpdateB2B As Boolean
        Dim tmp As String
        Dim SQLPriceGroup As String

        If impInUpdateB2B Then Exit Sub
        impInUpdateB2B = True

        SC.B2B = NewB2B

        ' With bRefresh False the combo already shows the user's choice, so only the voucher area
        ' is redrawn.
        If bRefresh Then
            DisplayB2B()
        Else
            DisplayVoucher()
        End If

        ' tmp starts empty and is later used as the price group code for FindPriceGroup, so
        ' MakeReqPriceGroup is what can fill it. If it stays empty, no default price group is
        ' picked.
        tmp = ""
        SQLPriceGroup = GSaleManager.MakeReqPriceGroup(SC.B2B, tmp)

        With MyControls.cboPriceGroup
            .DSN = GDataGDGlobal_definst.GD.DSN
            .SQL = SQLPriceGroup
            .BoundColumn = "tCode"
            .ListField = "CodeLabel"
        End With

        ' A locked price group always wins over the default derived from the contract customer.
        ' The lookup uses the cash desk company code, not the contract customer's company code.
        If Not (LockC.PriceGroup Is Nothing) Then
            UpdatePriceGroup(LockC.PriceGroup, True)
        Else
            UpdatePriceGroup(FindPriceGroup(UI.CompanyCode.Value, tmp), True)
        End If

        impInUpdateB2B = False
    End Sub

    ''' <summary>
    ''' The same re-entrancy guard as in UpdateB2B. bRefresh is False when the combo itself made the
    ''' change.
    ''' </summary>
    Private Sub UpdatePriceGroup(ByVal NewPG As GData.GPriceGroup, ByVal bRefresh As Boolean)
        Static impInUpdatePriceGroup As Boolean

        If impInUpdatePriceGroup Then Exit Sub
        impInUpdatePriceGroup = True

        SC.PriceGroup = NewPG
        If bRefresh Then
            DisplayPriceGroup()
        End If

        impInUpdatePriceGroup = False
    End Sub

#End Region

#Region "Display Functions"
    '#### Display Functions ####
    Private Sub ResetControls()
        With MyControls
            .lblLockB2C.Text = ""
            .cmdB2C.Visible = False
            .lblLockB2B.Visible = False
            .cboB2B.Visible = False
            .lblLockVoucher.Visible = False
            .txtVoucher.Visible = False
            .lblLockPriceGroup.Visible = False
            .cboPriceGroup.Visible = False
        End With
    End Sub

    ''' <summary>
    ''' The button is visible when the client module allows clients, and enabled only when the
    ''' client is neither locked nor fixed by the last operation.
    ''' </summary>
    Private Sub DisplayB2C()
        With MyControls
            .cmdB2C.Visible = SMClient.IsClientAllowed
            .cmdB2C.Enabled = (Not LockC.IsLockedB2C) And CanChangeB2C
            If LockC.IsLockedB2C Then
                .lblLockB2C.ForeColor = MyColorPermission
            Else
                .lblLockB2C.ForeColor = MyColorSale
            End If
            If Not (SC.B2C Is Nothing) Then
                MyControls.lblLockB2C.Text = SC.B2C.Code.Value + "  " + SC.B2C.Name.Value + " " + SC.B2C.SurName.Value
            Else
                MyControls.lblLockB2C.Text = FindMsg(MsgEnum.NoneSelected)
            End If
        End With
    End Sub

    Private Sub DisplayB2B()
        ' AndAlso binds tighter than OrElse. The value is True when the contract customer is
        ' fixed, or when a client with a contract link is set. In both cases the read-only label
        ' replaces the combo.
        Dim bIsB2BDisplayed As Boolean = (Not CanChangeB2B) OrElse (Not (SC.B2C Is Nothing)) AndAlso (SC.B2C.ContractCustomer_Code.Value <> "")

        With MyControls
            .lblLockB2B.Visible = LockC.IsLockedB2B Or bIsB2BDisplayed
            .cboB2B.Visible = Not .lblLockB2B.Visible
            If LockC.IsLockedB2B Then
                .lblLockB2B.ForeColor = MyColorPermission
            ElseIf bIsB2BDisplayed Then
                .lblLockB2B.ForeColor = MyColorSale
            End If
            If LockC.IsLockedB2B Or bIsB2BDisplayed Then
                If Not (SC.B2B Is Nothing) Then
                    MyControls.lblLockB2B.Text = SC.B2B.Code.Value + "  " + SC.B2B.Name.Value
                Else
                    MyControls.lblLockB2B.Text = FindMsg(MsgEnum.NoneSelected)
                End If
            Else
                If Not (SC.B2B Is Nothing) Then
                    MyControls.cboB2B.BoundText = SC.B2B.Code.Value
                Else
                    MyControls.cboB2B.BoundText = ""
                End If
            End If
        End With

        ' The voucher depends on SC.B2B, so it is redrawn every time the contract customer is.
        DisplayVoucher()
    End Sub

    Private Sub DisplayVoucher()
        If SC.B2BHasVoucher Then
            ' The voucher is read-only when it comes from the lock (shown as permission) or cannot
            ' be changed after this operation type (shown as sale).
            Dim bIsVoucherDisplayed As Boolean = (LockC.Voucher <> "") Or (Not CanChangeVoucher)
            With MyControls
                .lblVoucher.Visible = True
                .lblLockVoucher.Visible = bIsVoucherDisplayed
                .txtVoucher.Visible = Not bIsVoucherDisplayed
                If bIsVoucherDisplayed Then
                    If LockC.Voucher <> "" Then
                        .lblLockVoucher.ForeColor = MyColorPermission
                    Else
                        .lblLockVoucher.ForeColor = MyColorSale
                    End If
                    MyControls.lblLockVoucher.Text = SC.Voucher
                Else
                    ' Writing the text box raises TextChanged, which is ignored while bRaiseEvent
                    ' is False.
                    MyControls.txtVoucher.Text = SC.Voucher
                End If
            End With
        Else
            ' Clearing the voucher here keeps IsVoucherOK true and drops any stale voucher when
            ' the contract customer changes to one without vouchers.
            SC.Voucher = ""
            With MyControls
                .lblVoucher.Visible = False
                .lblLockVoucher.Visible = False
                .txtVoucher.Visible = False
            End With
        End If
    End Sub

    Private Sub DisplayPriceGroup()
        ' Only a locked price group is read-only. Otherwise the combo is shown, filled from the
        ' list that UpdateB2B built.
        Dim bIsPriceGroupDisplayed As Boolean = (Not LockC.PriceGroup Is Nothing)

        With MyControls
            .lblLockPriceGroup.Visible = bIsPriceGroupDisplayed
            .cboPriceGroup.Visible = Not bIsPriceGroupDisplayed
            .lblLockPriceGroup.ForeColor = MyColorPermission
            If bIsPriceGroupDisplayed Then
                MyControls.lblLockPriceGroup.Text = LockC.PriceGroup.Code.Value + "  " + LockC.PriceGroup.Label.Value
                ' Not applies to the bracket and Is binds tighter than Or. The list check is
                ' skipped only when both the client and the contract customer are locked and a
                ' locked contract customer exists.
                If Not (LockC.IsLockedB2C And LockC.IsLockedB2B) Or LockC.B2B Is Nothing Then
                    MyControls.cboPriceGroup.BoundText = LockC.PriceGroup.Code.Value
                    ' The hidden combo rejects a code missing from the current list. In that case
                    ' the price group is cleared, so IsValid fails and the error message is set.
                    If MyControls.cboPriceGroup.BoundText = "" Then
                        SC.PriceGroup = Nothing
                        MyControls.lblLockPriceGroup.ForeColor = MyColorInvalid
                        SC.ErrorMsg = FindMsg(MsgEnum.EInvalidLockedPriceGroup)
                    End If
                End If
            Else
                If Not (SC.PriceGroup Is Nothing) Then
                    MyControls.cboPriceGroup.BoundText = SC.PriceGroup.Code.Value
                Else
                    MyControls.cboPriceGroup.BoundText = ""
                End If
            End If
        End With
    End Sub
#End Region

#Region "Find Element Functions"
    '#### Find Element Functions ####
    Private Sub ShowClientList()
        ' Copies the current operation's identity so the client dialog receives it without getting
        ' the live SOperation object.
        Dim LastOp As New GSale.GSOperation

        With LastOp
            .OperationType = SOperation.OperationType
            .InternalRef = SOperation.InternalRef
            .CompanyCode.Value = SOperation.CompanyCode.Value
            .ContractCustomerCode.Value = SOperation.ContractCustomerCode.Value
        End With

        'Give Control to Client Management
        SMClient.TapeEchap()

        Call GWGClientGWGCGlobal_definst.GWGC.ShowClient(Nothing,
                                  UI.CompanyCode,
                                  False,
                                  False,
                                  False,
                                  False,
                                  False,
                                  False,
                                  UI.CashDeskModel.Code,
                                  Nothing,
                                  LastOp,
                                  "",
                                  True,
                                  0,
                                  Nothing)

        ' Runs after the dialog returns. Whatever client is then current, possibly the same one or
        ' Nothing, is passed through UpdateB2C.
        If Not GGCLientGGCGlobal_definst.GGC.IsConnected Then SMClient.DisplayErrConnectionLost()

        UpdateB2C(GGCLientGGCGlobal_definst.GGC.Client)
    End Sub

    ''' <summary>
    ''' An empty code returns Nothing without any lookup. Otherwise the client is filled by
    ''' FindClient, and Nothing is returned when it is not found.
    ''' </summary>
    Public Shared Function FindB2C(ByVal CompanyCode As String, ByVal Code As String) As GGCLient.GClient
        If Code = "" Then
            FindB2C = Nothing
            Exit Function
        End If

        Dim tmp As New GGCLient.GClient

        If Not (GGCLientGGCGlobal_definst.GGC.FindClient(New GBasic.GBString(CompanyCode), New GBasic.GBString(Code), tmp)) Then
            FindB2C = Nothing
        Else
            FindB2C = tmp
        End If
    End Function

    ''' <summary>
    ''' Works the same way as FindB2C, but for contract customers.
    ''' </summary>
    Public Shared Function FindB2B(ByVal CompanyCode As String, ByVal Code As String) As GData.GContractCustomer
        If Code = "" Then
            FindB2B = Nothing
            Exit Function
        End If

        Dim tmp As New GData.GContractCustomer

        If Not (GDataGDGlobal_definst.GD.FindContractCustomer(New GBasic.GBString(CompanyCode), New GBasic.GBString(Code), tmp)) Then
            FindB2B = Nothing
        Else
            FindB2B = tmp
        End If
    End Function

    ''' <summary>
    ''' Works the same way as FindB2C, but for price groups. An empty code, for example when
    ''' MakeReqPriceGroup gave none, yields Nothing.
    ''' </summary>
    Public Shared Function FindPriceGroup(ByVal CompanyCode As String, ByVal Code As String) As GData.GPriceGroup
        If Code = "" Then
            FindPriceGroup = Nothing
            Exit Function
        End If

        Dim tmp As New GData.GPriceGroup

        If Not (GDataGDGlobal_definst.GD.FindPriceGroup(New GBasic.GBString(CompanyCode), New GBasic.GBString(Code), tmp)) Then
            FindPriceGroup = Nothing
        Else
            FindPriceGroup = tmp
        End If
    End Function
#End Region

#Region "Handlers Functions"
    '#### Handlers functions ####

    Private Sub cmdB2C_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Events stay off while the dialog and UpdateB2C redraw the controls. ContextChange is
        ' raised afterwards even if the client did not change.
        bRaiseEvent = False
        SC.ErrorMsg = Nothing
        Call ShowClientList()
        bRaiseEvent = True
        RaiseEventContextChange()
    End Sub

    Private Sub cboB2B_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If bRaiseEvent Then
            Dim tmp As String = MyControls.cboB2B.BoundText
            Dim B2B As GData.GContractCustomer

            If tmp <> "" Then
                ' The code typed or picked is looked up under the cash desk company code.
                B2B = FindB2B(UI.CompanyCode.Value, tmp)
            Else
                B2B = Nothing
            End If

            Dim bRefreshB2BDisplay As Boolean = False

            If Not (B2B Is Nothing) Then
                ' An out-of-calendar contract customer only produces a warning and is still
                ' applied. bRefreshB2BDisplay then makes UpdateB2B redraw the whole contract
                ' customer area.
                If Not (B2B.ValidateContractCustomerSale()) Then
                    MsgBox(frmSale.DefInstance.GetMessageContractCustomerOutOfCalendar,
                        MsgBoxStyle.Exclamation)
                    bRefreshB2BDisplay = True
                End If
            End If

            SC.ErrorMsg = Nothing

            ' Events are lowered because UpdateB2B refills the voucher text box and the price
            ' group combo.
            bRaiseEvent = False
            UpdateB2B(B2B, bRefreshB2BDisplay)
            bRaiseEvent = True
            RaiseEventContextChange()
        End If
    End Sub

    Private Sub cboPriceGroup_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If bRaiseEvent Then
            Dim tmp As String = MyControls.cboPriceGroup.BoundText
            Dim PG As GData.GPriceGroup

            If tmp <> "" Then
                PG = FindPriceGroup(UI.CompanyCode.Value, tmp)
            Else
                PG = Nothing
            End If

            ' No redraw is needed, because the combo already shows the chosen price group.
            UpdatePriceGroup(PG, False)
            SC.ErrorMsg = Nothing
            RaiseEventContextChange()
        End If
    End Sub

    Private Sub txtVoucher_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If bRaiseEvent Then
            SC.ErrorMsg = Nothing
            'Info. partie saisie
            SC.Voucher = MyControls.txtVoucher.Text.Trim

            UpdateContext()

            RaiseEvent VoucherChange()

        End If
    End Sub


    ''' <summary>
    ''' Checks the fields again before notifying, so listeners read an up-to-date SC.
    ''' </summary>
    Private Sub RaiseEventContextChange()
        UpdateContext()
        RaiseEvent ContextChange()
    End Sub

    Private Sub UpdateContext()
        ' Validity is checked against SC.Voucher, which holds the trimmed text box or the shown voucher.
        GUIGUIGlobal_definst.GU.IsFieldValid(SC.IsVoucherOK, MyControls.lblVoucher)
        ' The price group check here is the same condition as SC.IsValid.
        GUIGUIGlobal_definst.GU.IsFieldValid(Not (SC.PriceGroup Is Nothing), MyControls.lblPriceGroup)
    End Sub

    ''' <summary>
    ''' The same four handlers are removed by RemoveHandlers, and the two lists must stay in step
    ''' for Dispose to detach everything.
    ''' </summary>
    Private Sub InitHandlers()
        AddHandler MyControls.cmdB2C.Click, AddressOf cmdB2C_Click
        AddHandler MyControls.cboB2B.Change, AddressOf cboB2B_Change
        AddHandler MyControls.cboPriceGroup.Change, AddressOf cboPriceGroup_Change
        AddHandler MyControls.txtVoucher.TextChanged, AddressOf txtVoucher_TextChanged
    End Sub

    Private Sub RemoveHandlers()
        RemoveHandler MyControls.cmdB2C.Click, AddressOf cmdB2C_Click
        RemoveHandler MyControls.cboB2B.Change, AddressOf cboB2B_Change
        RemoveHandler MyControls.cboPriceGroup.Change, AddressOf cboPriceGroup_Change
        RemoveHandler MyControls.txtVoucher.TextChanged, AddressOf txtVoucher_TextChanged
    End Sub

#End Region

    '-- Useful values for usage part --
    Dim CanChangeB2C As Boolean
    ''' <summary>
    ''' These flags are set by InitSaleCurrentContext on each InitContext and read by the checks and
    ''' Display methods.
    ''' </summary>
    Dim CanChangeB2B As Boolean
    Dim CanChangeVoucher As Boolean
    ''' <summary>
    ''' LockC is set once by Init and then only read. Its values override those derived from the
    ''' sale.
    ''' </summary>
    Private LockC As LockContextData

    ' Lock Capability for the sale context Data
    ' LockContextData : a copy of the sale Context Data priorities  
    Structure LockContextData
        Dim B2C As GGCLient.GClient 'gocrtdtl.tclientcode
        ''' <summary>
        ''' B2C and B2B each carry an explicit lock flag. PriceGroup is treated as locked when it is
        ''' not Nothing, and Voucher when it is not empty.
        ''' </summary>
        Dim IsLockedB2C As Boolean
        Dim B2B As GData.GContractCustomer 'goagtdtl.tcode
        Dim IsLockedB2B As Boolean
        Dim PriceGroup As GData.GPriceGroup
        Dim Voucher As String
    End Structure
End Class
