' A modal refund dialog for one permission: it resolves the permission's refund ticket and unit
' price, lets the cashier pick how many remaining units to refund, and hands the result back to
' the caller. ShowMe stores the permission and shows the form. On load, LoadMessage fills the
' captions, LoadData wires the sale-context controls into MF and seeds the unit count, and
' UpdateContextPriceGroup runs FindRefundTicket and then UpdateContext. UpdateContext validates
' everything, computes the total and enables OK. A context change from MF reruns the ticket
' lookup; a voucher change or a unit edit reruns only the validation.
Option Strict Off
Option Explicit On
Imports GSDControl.PermissionView
Imports GSDControl.PermissionViewCollection
Imports GSDControl.LinkedPermissionList
Imports GData.GCashier
Imports GSale.GTicketSale
Friend Class frmSDRefund
	Inherits System.Windows.Forms.Form
    '============================================================================
    ' Name:    frmSDRefund
    ' Purpose      : Form to select a permission to refund
    '============================================================================

    Private Permission As GSDControl.PermissionView
    ''' <summary>
    ''' Set to Nothing whenever FindRefundTicket cannot resolve a refund ticket, and UpdateContext
    ''' reports that as an error.
    ''' </summary>
    Private RefundTicket As New GData.GTicket
    Private StartValidityDate As New GBasic.GBDate
    Private Price As New GBasic.GBDouble
    Private UnitPrice As New GBasic.GBDouble
    ''' <summary>
    ''' Starts as the permission's remaining credit and is overwritten by UpdateContext with each
    ''' valid entry.
    ''' </summary>
    Private NumberOfUnit As Integer
    ''' <summary>
    ''' When False, the unit entry and spinner are hidden, so the count stays at the remaining
    ''' credit loaded in LoadData.
    ''' </summary>
    Private AllowPartial As Boolean
    Private bCustomerHasVoucher As Boolean

    ''' <summary>
    ''' Only the OK button sets this; Cancel or closing the window leaves it False, so OutData is
    ''' not written.
    ''' </summary>
    Private bValidOk As Boolean
    Private WithEvents MF As New GSDManageForm

    ''' <summary>
    ''' Written by FindRefundTicket and read by UpdateContext; strPriceError holds the message from
    ''' a failed price lookup.
    ''' </summary>
    Private bPriceOk As Boolean
    Private strPriceError As String

    ''' <summary>
    ''' Keeps UpdateContext from running until LoadData has finished, including any Change event
    ''' raised while LoadData sets the unit count.
    ''' </summary>
    Private bLoaded As Boolean = False

    ''' <summary>
    ''' Each value is a message index inside message group 75, passed to FindMessage.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        EfraPermTicket = 4
        EfraRefundTicket = 5
        ElblPermTicket = 6
        ElblRemain = 7
        ElblRefundTicket = 8
        ElblUnitPrice = 9
        ElblTotalPrice = 10
        ElblNbUnit = 11
        EInvalidNbUnit = 12
        ErrNoReloadTicket = 14
    End Enum

    ''' <summary>
    ''' AllowPartial is read before ShowDialog so that UpdateContext sees it. MF is disposed and
    ''' cleared afterwards whatever the outcome, so the form's sale context cannot be used after
    ''' ShowMe returns.
    ''' </summary>
    Public Function ShowMe(ByVal Permission As GSDControl.PermissionView, ByRef OutData As GDeclaration.OutDataPermission) As Boolean
        Me.Permission = Permission
        Me.AllowPartial = GGlobal.UI.Cashier.Allow("SSRefundPartial")
        lblStatus.Text = ""
        Me.ShowDialog()
        frmSale.DefInstance.Refresh()

        If bValidOk Then
            OutData.B2C = MF.SC.B2C
            OutData.B2B = MF.SC.B2B
            OutData.Voucher = MF.SC.Voucher
            OutData.PriceGroup = MF.SC.PriceGroup
            OutData.Ticket = RefundTicket
            ' The usage returned is the refund ticket's minimum unit, the same unit the price was
            ' looked up with.
            OutData.TicketUsage = RefundTicket.MinUnit
            ' Price is UnitPrice times NumberOfUnit, as last computed by a successful
            ' UpdateContext.
            OutData.Price = Price.Value
            OutData.StartValidityDate = StartValidityDate.Value
            OutData.NumberOfUnit = NumberOfUnit
        End If
        MF.Dispose()
        MF = Nothing
        ShowMe = bValidOk
    End Function

    Private Sub LoadMessage()

        Me.Text = GGlobal.MMessage.FindMessage(75, ELabel.ETitle)
        fraPermTicket.Text = GGlobal.MMessage.FindMessage(75, ELabel.EfraPermTicket)
        fraRefundTicket.Text = GGlobal.MMessage.FindMessage(75, ELabel.EfraRefundTicket)
        lblPermTicket.Text = GGlobal.MMessage.FindMessage(75, ELabel.ElblPermTicket) & " :"
        lblRemain.Text = GGlobal.MMessage.FindMessage(75, ELabel.ElblRemain) & " :"
        lblRefundTicket.Text = GGlobal.MMessage.FindMessage(75, ELabel.ElblRefundTicket) & " :"
        lblUnitPrice.Text = GGlobal.MMessage.FindMessage(75, ELabel.ElblUnitPrice) & " :"
        lblTotalPrice.Text = GGlobal.MMessage.FindMessage(75, ELabel.ElblTotalPrice) & " :"
        lblNbUnit.Text = GGlobal.MMessage.FindMessage(75, ELabel.ElblNbUnit) & " :"
        cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EAOK)
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EACancel)
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        bValidOk = True
	    Me.Close()
    End Sub

    Private Sub frmSDRefund_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        fraData.BackColor = System.Drawing.SystemColors.Control

        LoadMessage()

        LoadData()

        ' bLoaded must be True before the first UpdateContextPriceGroup, or the initial validation
        ' would be skipped and OK would keep its designer state.
        bLoaded = True
        Me.UpdateContextPriceGroup()
    End Sub

    Private Sub LoadData()
        Dim ControlData As GSDManageForm.ControlData

        ControlData.lblB2C = lblB2C
        ControlData.lblLockB2C = lblLockB2C
        ControlData.cmdB2C = Me.cmdChangeB2C

        ControlData.lblB2B = lblB2B
        ControlData.lblLockB2B = lblLockB2B
        ControlData.cboB2B = Me.GComboB2B

        ControlData.lblPriceGroup = lblPriceGroup
        ControlData.lblLockPriceGroup = lblLockPriceGroup
        ControlData.cboPriceGroup = Me.GComboPriceGroup

        ControlData.lblVoucher = lblVoucher
        ControlData.txtVoucher = txtVoucher
        ControlData.lblLockVoucher = lblLockVoucher

        ' Hands the B2C, B2B, price group and voucher controls to MF, which then raises
        ' ContextChange and VoucherChange for this form.
        MF.Init(ControlData, Nothing)
        MF.InitContext()

        lblPermTicketValue.Text = Permission.Label
        ' Taken from the current sale operation and later used as the date for the refund price
        ' lookup.
        StartValidityDate.Value = GGlobal.SOperation.StartValidityDate.Value

        ' For example, a remaining credit of 5 shows 5 in both labels and the entry; lblPermUnit
        ' is read back as the upper bound in UpdateContext and the scroll handler.
        NumberOfUnit = Permission.RemainingCredit
        lblPermUnit.Text = CStr(NumberOfUnit)
        lblNbUnitValue.Text = CStr(NumberOfUnit)

        GnumNbUnit.Text = CStr(NumberOfUnit)

    End Sub

    ''' <summary>
    ''' Validation runs in a fixed order, so the status shows the first failure: missing ticket,
    ''' then price error, then an out-of-range count. A non-integer entry and a bad voucher disable
    ''' OK without a message.
    ''' </summary>
    Private Sub UpdateContext()
        If bLoaded Then
            Dim bOK As Boolean
            bOK = True

            lblStatus.Text = ""

            If RefundTicket Is Nothing Then
                bOK = False
                lblStatus.Text = GGlobal.MMessage.FindMessage(75, ELabel.ErrNoReloadTicket)
            End If

            If bOK And bPriceOk Then
                lblUnitPriceValue.Text = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(UnitPrice.Value)
            Else
                lblUnitPriceValue.Text = ""
                If bOK Then lblStatus.Text = strPriceError
            End If

            ' A non-integer entry clears bOK here, so the range check below never calls CInt on
            ' invalid text.
            bOK = bOK And UpgradeSupport.GUIGUIGlobal_definst.GU.IsIntegerFieldValid(GnumNbUnit.Text)

            ' With 5 units remaining, 7 or 0 is rejected and 3 is accepted.
            If bOK AndAlso ((CInt(GnumNbUnit.Text) > CInt(lblPermUnit.Text)) OrElse (CInt(GnumNbUnit.Text) < 1)) Then
                bOK = False
                lblStatus.Text = GGlobal.MMessage.FindMessage(75, ELabel.EInvalidNbUnit)
            End If

            If bOK Then
                NumberOfUnit = CInt(GnumNbUnit.Text)
                ' For example, a unit price of 12.50 and 3 units give 37.50.
                Price.Value = UnitPrice.Value * NumberOfUnit
                lblTotalPriceValue.Text = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(Price.Value, True)
            Else
                lblTotalPriceValue.Text = ""
            End If

            ' The voucher is checked after the total, so an invalid voucher still shows the total
            ' but blocks OK.
            bOK = bOK And MF.SC.IsVoucherOK

            GnumNbUnit.Visible = AllowPartial
            updNbUnit.Visible = AllowPartial

            cmdOK.Enabled = bOK
        End If
    End Sub

    ''' <summary>
    ''' The arrows move against the scroll value: a lower NewValue adds a unit and a higher one
    ''' removes a unit. The count stays between 1 and the remaining credit, and an empty entry is
    ''' left unchanged.
    ''' </summary>
    Private Sub updNbUnit_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles updNbUnit.Scroll
        If e.NewValue < updNbUnit.Value Then
            If GnumNbUnit.Text <> "" AndAlso CInt(GnumNbUnit.Text) < CInt(lblPermUnit.Text) Then
                GnumNbUnit.Text = CStr(CDbl(GnumNbUnit.Text) + 1)
            End If
        ElseIf e.NewValue > updNbUnit.Value Then
            If GnumNbUnit.Text <> "" AndAlso CInt(GnumNbUnit.Text) > 1 Then
                GnumNbUnit.Text = CStr(CDbl(GnumNbUnit.Text) - 1)
            End If
        End If

        UpdateContext()
    End Sub

    Private Sub GnumNbUnit_Change(ByVal Sender As Object, ByVal e As GXNumeric.GNumeric.ChangeEventArgs) Handles GnumNbUnit.Change
        UpdateContext()
    End Sub

    ''' <summary>
    ''' FindRefundTicket must run first because UpdateContext reads RefundTicket, bPriceOk,
    ''' strPriceError and UnitPrice.
    ''' </summary>
    Private Sub UpdateContextPriceGroup()
        FindRefundTicket()
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Resets all results and then works in steps: find the permission's ticket in the selected
    ''' price group, follow its refund ticket code and minimum unit, then price that ticket in the
    ''' main currency at StartValidityDate. Callers ignore the return value and read the fields
    ''' instead.
    ''' </summary>
    Private Function FindRefundTicket() As Boolean
        RefundTicket = Nothing
        bPriceOk = False
        strPriceError = Nothing
        FindRefundTicket = False

        ' With an invalid sale context, RefundTicket stays Nothing, so UpdateContext shows the
        ' no-reload-ticket message.
        If Not MF.SC.IsValid Then GoTo ExitFunction

        Dim PermT As New GData.GTicket

        ' find the ticket to be refunded
        If Not UpgradeSupport.GDataGDGlobal_definst.GD.FindTicketWithoutKeyInPG(MF.SC.PriceGroup.CompanyCode, MF.SC.PriceGroup.Code, New GBasic.GBString(Permission.TicketCompanyCode), New GBasic.GBString(Permission.TicketCode), Permission.TicketUsage, PermT) Then GoTo ExitFunction

        ' ticket has no refund ticket
        If PermT.RefundTicket_Code.Value = "" Then GoTo ExitFunction

        RefundTicket = New GData.GTicket

        ' find REFUND ticket with same minusage of the ticket to be refunded in Price Group
        If Not UpgradeSupport.GDataGDGlobal_definst.GD.FindTicketWithoutKeyInPG(MF.SC.PriceGroup.CompanyCode, MF.SC.PriceGroup.Code, PermT.RefundTicket_CompanyCode, PermT.RefundTicket_Code, PermT.RefundTicket_MinUnit.Value, RefundTicket) Then
            RefundTicket = Nothing
            GoTo ExitFunction
        End If

        ' The caption is the code and minimum unit run together, followed by the label.
        lblRefundTicketValue.Text = RefundTicket.Code.Value & CStr(RefundTicket.MinUnit) & "  " & RefundTicket.Label.Value

        ' When pricing fails, the refund ticket is kept and the global error message is saved, so
        ' UpdateContext shows the price error instead of the missing-ticket error.
        If Not MF.SC.PriceGroup.FindPriceWithDate(RefundTicket, RefundTicket.MinUnit, UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.Code, StartValidityDate, UnitPrice, True) Then
            strPriceError = UpgradeSupport.GBasicGBGlobal_definst.GB.Error.message.Message
        Else
            bPriceOk = True
        End If

        FindRefundTicket = False

ExitFunction:

    End Function

    ''' <summary>
    ''' A B2C, B2B or price group change can alter the ticket and its price, so both are resolved
    ''' again.
    ''' </summary>
    Private Sub MF_ContextChange() Handles MF.ContextChange
        UpdateContextPriceGroup()
    End Sub


    ''' <summary>
    ''' A voucher change only affects IsVoucherOK, so revalidating is enough.
    ''' </summary>
    Private Sub MF_VoucherChange() Handles MF.VoucherChange
        UpdateContext()
    End Sub
End Class
