' A dialog for changing a sale transaction's contract customer, and with it the voucher number
' and, when allowed, the price group. On load it counts the transaction's payment operations and
' reads the current customer. It then fills the customer combo and sets captions from message
' group 49. Each customer selection loads that customer into TmpContractCustomer, which decides
' whether the price group and voucher fields are shown. UpdateContext re-checks the OK button
' after every edit. On OK the new values are confirmed and passed to ChangeContractCustomer, and
' the outcome for the price group is exposed through PriceGroupWasUpdatedWithSuccess.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports GUI
Imports GData
Friend Class frmChange
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' TransactionCode, ContractCustomerCode, Voucher and OKUpdatePriceGroup must be set before the
    ''' form loads, because Load and LoadGComboCC read them.
    ''' </summary>
    Public TransactionCode As Integer

    Public ContractCustomerCode As New GBasic.GBString
    ''' <summary>
    ''' Load can only turn this to False, when the payment count is not exactly one; it never sets
    ''' it True.
    ''' </summary>
    Public OKUpdatePriceGroup As Boolean
    Public PriceGroupWasUpdatedWithSuccess As Boolean = False

    Public Voucher As New GBasic.GBString
    ''' <summary>
    ''' ContractCustomer holds the transaction's original customer, whose OrderEntry filters the
    ''' customer list; TmpContractCustomer holds the customer currently selected in the combo.
    ''' </summary>
    Private ContractCustomer As New GData.GContractCustomer
    Private TmpContractCustomer As New GData.GContractCustomer
    ''' <summary>
    ''' Each value is a message index within group 49, passed to FindMessage.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        Efraid = 1
        ETransactionCode = 2
        ECurrentValue = 3
        EOldCC = 4
        EOldPG = 5
        EOldVoucher = 6
        ENewValue = 7
        ENewCC = 8
        ENewPG = 9
        ENewVoucher = 10
        EOK = 11
        ECancel = 12
        EHelp = 13
        EMSGOK = 14
        ELabelTransaction = 66
        EMessageValid = 15
        EMessageValidPG = 16
        ETitleValid = 17
    End Enum


    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub


    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim FOK As Boolean
        Dim NewCC As New GBasic.GBString
        Dim NewVoucher As New GBasic.GBString
        Dim NewPG As New GBasic.GBString
        Dim ret As Short
        FOK = True
        ' Starts at Yes so that the price-group question and the save still run when the first
        ' question is skipped.
        ret = MsgBoxResult.Yes
        NewCC.Value = Me.GComboCC.Text
        NewVoucher.Value = Me.GMaskVoucher.Text
        NewPG.Value = Me.GComboPG.Text
        ' Work is done only if something changed: a different non-empty customer, any chosen price
        ' group, or a different voucher. For example, with the same customer, no price group and
        ' the same voucher, nothing is saved and FOK stays True, so no error is shown.
        If (NewCC.Value <> Me.ContractCustomerCode.Value And NewCC.Value <> "") Or NewPG.Value <> "" Or NewVoucher.Value <> Me.Voucher.Value Then
            ' A change of price group alone skips this first question, and ret stays Yes.
            If NewCC.Value <> Me.ContractCustomerCode.Value Or NewVoucher.Value <> Me.Voucher.Value Then
                ret = GMessageBox.Question(GGlobal.MMessage.FindMessage(49, ELabel.EMessageValid), GGlobal.ApplicationTitle + " - " + GGlobal.MMessage.FindMessage(49, ELabel.ETitleValid), MsgBoxStyle.OkOnly)
            End If

            ' The price-group question is asked only after the first answer was Yes and a price
            ' group was picked.
            If ret = MsgBoxResult.Yes And NewPG.Value <> "" Then
                ret = GMessageBox.Question(GGlobal.MMessage.FindMessage(49, ELabel.EMessageValidPG), GGlobal.ApplicationTitle + " - " + GGlobal.MMessage.FindMessage(49, ELabel.ETitleValid), MsgBoxStyle.OkOnly)
            End If
            If ret = MsgBoxResult.Yes Then
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                ' The last two arguments say whether the UI is in adjustment mode and pass the
                ' cash desk's KeepPermissionData flag.
                FOK = GSaleGSLGlobal_definst.GSL.ChangeContractCustomer(TransactionCode, NewCC, NewVoucher, NewPG, GGlobal.SConfig.Folder, GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj, GGlobal.UI.CashDesk.KeepPermissionData.Value)
                ' The flag is only ever set here and never cleared, so it reports a save that
                ' included a price group.
                If FOK = True And NewPG.Value <> "" Then PriceGroupWasUpdatedWithSuccess = True
                System.Windows.Forms.Cursor.Current = Cursors.Default
            End If
        End If
        ' Declining a question leaves FOK True, so only a failed save shows an error; the form
        ' closes either way.
        If FOK = False Then
            GUI.GErrorMessage.Display(GSaleGSLGlobal_definst.GSL.Error, True, "", "", Nothing)
        End If

        Me.Close()

    End Sub


    Private Sub frmChange_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim FOK As Boolean
        Dim OtherPayment As New GSale.GSOperation
        Dim count As Short
        count = 0
        ' Walks the transaction's payment operations with FindFirst/FindNext until one returns
        ' False, counting them.
        FOK = GSaleGSLGlobal_definst.GSL.SCashState.FindFirstPaymentOperationFromTransaction(Me.TransactionCode, OtherPayment)
        Do While FOK
            count = count + 1
            FOK = GSaleGSLGlobal_definst.GSL.SCashState.FindNextPaymentOperationFromTransaction(OtherPayment)
        Loop
        If count <> 1 Then
            'Si multi paiement, pas de changement de groupe tarifaire
            'Si pas de paiement pas de changement de groupe tarifaire non plus
            Me.OKUpdatePriceGroup = False
        End If

        ' The original customer must be loaded before LoadGComboCC, whose query filters on its
        ' OrderEntry.
        FOK = GDataGDGlobal_definst.GD.FindContractCustomer(GGlobal.UI.CompanyCode, Me.ContractCustomerCode, ContractCustomer)
        Me.LoadGComboCC()

        Me.LoadMessage()

        ' Run last so the OK button reflects the values just bound.
        Call Me.UpdateContext()
    End Sub

    Private Sub LoadMessage()


        Me.Text = GGlobal.MMessage.FindMessage(49, ELabel.ETitle)
        Me.lblNewCC.Text = GGlobal.MMessage.FindMessage(49, ELabel.ENewCC)
        Me.lblNewPG.Text = GGlobal.MMessage.FindMessage(49, ELabel.ENewPG)
        Me.lblNewVoucher.Text = GGlobal.MMessage.FindMessage(49, ELabel.ENewVoucher)


        Me.cmdOk.Text = GGlobal.MMessage.FindMessage(49, ELabel.EOK)
        Me.cmdCancel.Text = GGlobal.MMessage.FindMessage(49, ELabel.ECancel)

    End Sub

    Private Sub LoadGComboCC()

        ' Lists customers of the current company that are linked to the current cash desk model
        ' and share the original customer's OrderEntry value. GCode is the trimmed code, bound to
        ' the combo; GLabel ("code name") is what the combo shows.
        Dim strSQL As String = " SELECT LTRIM(rtrim(ContractCustomer_Code)) AS GCode,ContractCustomer_Code+' '+ContractCustomer_Name As GLabel"
        strSQL = strSQL & " FROM TmpCDMContractCustomer,ContractCustomer"
        strSQL = strSQL & " WHERE ContractCustomer.CompanyCode" & GGlobal.UI.CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " AND ContractCustomer.OrderEntry=" & ContractCustomer.OrderEntry.VBtoSQL(GDataGDGlobal_definst.GD.BaseType)
        strSQL = strSQL & " AND ContractCustomer.CompanyCode=TmpCDMContractCustomer.ContractCustomer_CompanyCode"
        strSQL = strSQL & " AND ContractCustomer.Code=TmpCDMContractCustomer.ContractCustomer_Code"
        strSQL = strSQL & " AND TmpCDMContractCustomer.CashDeskModel_CompanyCode" & GGlobal.UI.CashDeskModel.CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " AND TmpCDMContractCustomer.CashDeskModel_Code" & GGlobal.UI.CashDeskModel.Code.VBtoSQLEgal
        strSQL = strSQL & " ORDER BY ContractCustomer_Code"


        Me.GComboCC.DSN = GDataGDGlobal_definst.GD.DSN
        Me.GComboCC.SQL = strSQL
        Me.GComboCC.BoundColumn = "GCode"
        Me.GComboCC.ListField = "GLabel"
        ' Preselects the transaction's current customer.
        Me.GComboCC.BoundText = Me.ContractCustomerCode.Value
    End Sub

    Private Sub LoadGComboPG(ByRef ContractCustomer As GData.GContractCustomer)

        Dim strSQL As String
        ' The price-group query depends on the given customer; its tCode column is bound and its
        ' CodeLabel column is displayed.
        strSQL = GSaleManager.PriceGroupOfContractCustomer(ContractCustomer)

        Me.GComboPG.DSN = GDataGDGlobal_definst.GD.DSN
        Me.GComboPG.SQL = strSQL
        Me.GComboPG.BoundColumn = "tCode"
        Me.GComboPG.ListField = "CodeLabel"
        ' Starts with no price group, so NewPG stays empty unless the user picks one.
        Me.GComboPG.BoundText = ""
        Me.GComboPG.GEnabled = Me.OKUpdatePriceGroup
    End Sub

    Private Sub frmChange_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

        ' Releases the database connections that both combos opened through their DSN.
        Me.GComboCC.GConnectClose()
        Me.GComboPG.GConnectClose()

    End Sub


    Private Sub GComboCC_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboCC.Change
        Dim CodeCC As New GBasic.GBString
        CodeCC.Value = Me.GComboCC.BoundText
        ' With no customer selected, the price-group and voucher inputs are disabled instead of
        ' being reloaded.
        If CodeCC.Value <> "" Then
            GDataGDGlobal_definst.GD.FindContractCustomer(GGlobal.UI.CompanyCode, CodeCC, Me.TmpContractCustomer)
            If Me.GComboPG.GEnabled = False Then
                Me.GComboPG.GEnabled = True
            End If
            If Me.GMaskVoucher.GEnabled = False Then
                Me.GMaskVoucher.GEnabled = True
            End If
            If Me.OKUpdatePriceGroup = True Then
                Call Me.LoadGComboPG(Me.TmpContractCustomer)
            Else
                Me.lblNewPG.Visible = False
                Me.GComboPG.Visible = False
            End If
            ' The voucher box is shown only for customers that use voucher numbers or order entry,
            ' and it is prefilled with the original voucher. Otherwise it is cleared, so an empty
            ' voucher is sent on OK.
            If Me.TmpContractCustomer.NumberOfVoucher.Value = True Or Me.TmpContractCustomer.OrderEntry.Value = True Then
                lblNewVoucher.Visible = True
                GMaskVoucher.Visible = True
                Me.GMaskVoucher.Text = Me.Voucher.Value
            Else
                GMaskVoucher.Text = ""
                lblNewVoucher.Visible = False
                GMaskVoucher.Visible = False
            End If

        Else
            Me.GComboPG.GEnabled = False
            Me.GMaskVoucher.GEnabled = False


        End If

        Call Me.UpdateContext()


    End Sub

    Private Sub GComboPG_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboPG.Change

        Call Me.UpdateContext()
    End Sub

    Private Sub UpdateContext()

        Dim EnabledOkButton As Boolean = False

        ' OK stays disabled when no customer is selected, or when the selected customer needs a
        ' voucher and the trimmed voucher is blank. For example, with a customer chosen,
        ' NumberOfVoucher True and a voucher of "  ", OK is disabled.
        If Trim(Me.GComboCC.BoundText) = "" Or (Trim(Me.GMaskVoucher.Text) = "" And (Me.TmpContractCustomer.NumberOfVoucher.Value = True Or Me.TmpContractCustomer.OrderEntry.Value = True)) Then
            EnabledOkButton = False
        Else
            EnabledOkButton = True
        End If

        cmdOk.Enabled = EnabledOkButton

    End Sub


    ''' <summary>
    ''' Leaving the combo and editing the voucher both re-run the same OK-button check.
    ''' </summary>
    Private Sub GComboCC_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboCC.Leave
        Call Me.UpdateContext()
    End Sub

    Private Sub GMaskVoucher_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskVoucher.Change
        Call Me.UpdateContext()
    End Sub
End Class
