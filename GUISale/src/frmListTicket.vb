' Shows a dialog where the user picks either a ticket or a price group for one company, from two
' database-bound combos. Load builds one SQL query per combo. It reads the cash-desk-model tables
' when settings come from GD with a non-empty GDCDMCode, or do not come from GD at all. Otherwise
' it reads TmpAllTicket and PriceGroup. A change in either combo clears the other and records the
' chosen kind in nSelTyp, which gates the OK button. OK copies the chosen combo's bound value into
' strSelAllocation before closing.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Friend Class frmListTicket
	Inherits System.Windows.Forms.Form


	''' <summary>
	''' Must be assigned before the form loads, since Load copies it into every company filter of
	''' both queries.
	''' </summary>
	Public CompanyCode As String

	''' <summary>
	''' Set only by OK: the ticket combo's bound tCode when nSelTyp is 1, otherwise the price
	''' group's bound tCode.
	''' </summary>
	Public strSelAllocation As String
	''' <summary>
	''' 1 means a ticket is chosen, 3 a price group, and -1 means nothing with a bound value is
	''' chosen.
	''' </summary>
	Public nSelTyp As Short

	''' <summary>
	''' Each value is passed as a message index within group 22, so the order must match the stored
	''' captions.
	''' </summary>
	Public Enum ELabel
		EmnuTitle

		EcmdOK
		EcmdCancel

		ElblTicket
		ElblPriceGroup
	End Enum

    ''' <summary>
    ''' Company whose tickets were last extracted into TmpAllTicket, so reloading this instance for
    ''' the same company skips the extraction.
    ''' </summary>
    Private sLastCompanyCode As String

    Private Sub frmListTicket_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim sSQL As String
        Dim sSQLPriceGroup As String
        Dim sCompanyCode As GBasic.GBString

        sCompanyCode = New GBasic.GBString
        ' Starts with no selection, so OK stays disabled until a combo change yields a bound
        ' value.
        nSelTyp = -1
        Me.cmdOK.Enabled = False
        LoadMessage()

        sCompanyCode.Value = Me.CompanyCode
        Dim usage As New GBasic.GBBoolean

        If (GGlobal.ConfigFromGD And GGlobal.GDCDMCode.Value <> "") Or (GGlobal.ConfigFromGD = False) Then

            ' tCode appends the usage as text to the trimmed ticket code, so one ticket code held
            ' under two usages gives two distinct bound values.
            sSQL = "Select ltrim(" & "rtrim(Ticket_Code)) + " & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GDataGDGlobal_definst.GD.BaseType, "Ticket_Usage") & " as tCode" & ", Ticket_Label"
            sSQL = sSQL & " FROM TmpCDMTicket WHERE Ticket_CompanyCode" & sCompanyCode.VBtoSQLEgal
            sSQL = sSQL & " AND CashDeskModel_CompanyCode" & GGlobal.UI.CashDeskModel.CompanyCode.VBtoSQLEgal
            sSQL = sSQL & " AND CashDeskModel_Code" & GGlobal.UI.CashDeskModel.Code.VBtoSQLEgal
            sSQL = sSQL & " ORDER By Ticket_Code, Ticket_Usage"

            ' The same flag is reused: True filters PriceGroup_Sale, then False filters
            ' PriceGroup_Loyalty. The result is sale groups that are not loyalty groups, excluding
            ' the reserved price group.
            usage.Value = True
            sSQLPriceGroup = "SELECT ltrim(" & "rtrim(PriceGroup_Code)) as tCode" & ", PriceGroup_Code+' '+PriceGroup_Label As CodeLabel"
            sSQLPriceGroup = sSQLPriceGroup & " FROM TmpCDMPriceGroup WHERE PriceGroup_CompanyCode" & sCompanyCode.VBtoSQLEgal & " And PriceGroup_Code" & GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLDiff & " And PriceGroup_Sale=" & usage.VBtoSQL(GDataGDGlobal_definst.GD.BaseType)
            usage.Value = False
            sSQLPriceGroup = sSQLPriceGroup & " And PriceGroup_Loyalty=" & usage.VBtoSQL(GDataGDGlobal_definst.GD.BaseType)
            sSQLPriceGroup = sSQLPriceGroup & " AND CashDeskModel_CompanyCode" & GGlobal.UI.CashDeskModel.CompanyCode.VBtoSQLEgal
            sSQLPriceGroup = sSQLPriceGroup & " AND CashDeskModel_Code" & GGlobal.UI.CashDeskModel.Code.VBtoSQLEgal
            sSQLPriceGroup = sSQLPriceGroup & " ORDER BY PriceGroup_Code"

        Else

            ' Extraction into TmpAllTicket runs only when the company differs from the previous
            ' load of this instance.
            If sCompanyCode.Value <> sLastCompanyCode Then
                sLastCompanyCode = sCompanyCode.Value
                GDataGDGlobal_definst.GD.ExtractAllTicket(sCompanyCode)
            End If

            sSQL = "SELECT LTRIM(" & "rtrim(Ticket_Code)) + " & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GDataGDGlobal_definst.GD.BaseType, "Ticket_Usage") & " AS tCode" & ", Ticket_Label"
            sSQL = sSQL & " FROM TmpAllTicket WHERE Ticket_CompanyCode" & sCompanyCode.VBtoSQLEgal
            sSQL = sSQL & " ORDER BY Ticket_Code, Ticket_Usage"

            sSQLPriceGroup = "SELECT LTRIM(" & "rtrim(Code)) AS tCode" & ", Code+' '+ Label AS CodeLabel"
            sSQLPriceGroup = sSQLPriceGroup & " FROM PriceGroup WHERE CompanyCode" & sCompanyCode.VBtoSQLEgal & " And Code" & GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLDiff
            ' Unlike the cash-desk-model branch, only the Sale flag is filtered here; loyalty
            ' groups are not excluded.
            usage.Value = True
            sSQLPriceGroup = sSQLPriceGroup & " And Sale=" & usage.VBtoSQL(GDataGDGlobal_definst.GD.BaseType)
            sSQLPriceGroup = sSQLPriceGroup & " ORDER BY Code"

        End If

        ' Both combos bind on tCode and show a label, so BoundText later holds the trimmed code.
        With Me.GComboTicket
            .DSN = GDataGDGlobal_definst.GD.DSN
            .SQL = sSQL
            .BoundColumn = "tCode"
            .ListField = "Ticket_Label"
        End With

        With Me.GComboPriceGroup
            .DSN = GDataGDGlobal_definst.GD.DSN
            .SQL = sSQLPriceGroup
            .BoundColumn = "tCode"
            .ListField = "CodeLabel"
        End With

    End Sub

    Private Sub frmListTicket_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        GComboPriceGroup.GConnectClose()
        GComboTicket.GConnectClose()
    End Sub

    Private Sub LoadMessage()
        Me.Text = GGlobal.MMessage.FindMessage(22, ELabel.EmnuTitle)
        Me.cmdOK.Text = GGlobal.MMessage.FindMessage(22, ELabel.EcmdOK)
        Me.cmdCancel.Text = GGlobal.MMessage.FindMessage(22, ELabel.EcmdCancel)
        Me.lblTicket.Text = GGlobal.MMessage.FindMessage(22, ELabel.ElblTicket)
        Me.lblPriceGroup.Text = GGlobal.MMessage.FindMessage(22, ELabel.ElblPriceGroup)

    End Sub

    Private Sub GComboPriceGroup_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboPriceGroup.Change
        Call EnableCmds(3)
    End Sub

    Private Sub GComboTicket_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboTicket.Change
        Call EnableCmds(1)
    End Sub

    ''' <summary>
    ''' nTyp 1 means the ticket combo changed; any other value, including 3, means the price group
    ''' combo changed. Example: picking a ticket clears the price group's BoundText and sets nSelTyp
    ''' to 1. Text that matches no item leaves BoundText empty, so nSelTyp stays -1 and OK stays
    ''' disabled.
    ''' </summary>
    Private Sub EnableCmds(ByRef nTyp As Short)

        Dim objSelCombo As GXCombo.GCombo
        Dim objUnSelCombo As GXCombo.GCombo

        If nTyp = 1 Then
            objSelCombo = Me.GComboTicket
            objUnSelCombo = Me.GComboPriceGroup
        Else
            objSelCombo = Me.GComboPriceGroup
            objUnSelCombo = Me.GComboTicket
        End If

        ' Cleared first, so an emptied or unmatched combo always disables OK.
        Me.nSelTyp = -1

        If objSelCombo.Text <> "" Then
            objUnSelCombo.BoundText = ""
            If objSelCombo.BoundText <> "" Then Me.nSelTyp = nTyp
        End If

        Me.cmdOK.Enabled = (Me.nSelTyp <> -1)


    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' Any nSelTyp other than 1 takes the price group's value; OK is only enabled when nSelTyp
        ' is 1 or 3.
        Me.strSelAllocation = IIf(Me.nSelTyp = 1, Me.GComboTicket.BoundText, Me.GComboPriceGroup.BoundText)
        Me.Close()
    End Sub

End Class
