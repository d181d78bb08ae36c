''' <summary>
''' Lets the user choose the currency of the current operation from the currencies that have an
''' exchange rate, other than the main currency. The Load handler builds the query and binds the
''' list through GDBList, showing Label and using the trimmed code as the value. It then preselects
''' the operation's current code and enables OK only while a row is selected. OK writes the chosen
''' code back to GGlobal.SOperation.CurrencyCode, and Cancel closes without changing it.
''' </summary>
Friend Class frmCurrency
	Inherits System.Windows.Forms.Form
	
	Private Enum EELabel
		EfrmCurrency = 0
	End Enum
	
	Private Glist As GUI.GDBList
	'=============================================================
	' Load a message for this Form
	'=============================================================
	Private Sub loadMessage()
		Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDCurrency, EELabel.EfrmCurrency)
        With UpgradeSupport.GUIGUIGlobal_definst.GU.Translator
            Me.cmdOK.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGOk)
            Me.cmdCancel.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGCancel)
        End With
    End Sub

    Private Sub lstCurrency_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCurrency.DoubleClick
        ' A double click acts like OK, but only while OK is enabled, that is, while a row is
        ' selected.
        If Me.cmdOK.Enabled Then Me.cmdOK.PerformClick()
    End Sub

    Private Sub frmCurrency_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim SqlExtra As String

        ' DISTINCT is needed because joining TCurrency with ExchangeRate yields one row for each
        ' rate in which the currency appears on either side.
        SqlExtra = " SELECT DISTINCT LTRIM(RTRIM(Code)) AS TCode,Label FROM TCurrency,ExchangeRate"
        SqlExtra = SqlExtra + " WHERE Code" + UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.Code.VBtoSQLDiff
        SqlExtra = SqlExtra + " AND ((TCurrency_Code2=Code) OR (TCurrency_Code1=Code))"
        ' When the main currency is of the euro type, the euro currency is left out as well.
        If UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CurrencyType = GData.GDeclaration.ECurrencyType.ECTEuro Then
            SqlExtra = SqlExtra + " AND Code" + UpgradeSupport.GDataGDGlobal_definst.GD.EuroCurrency.Code.VBtoSQLDiff
        End If
        SqlExtra = SqlExtra + " ORDER BY Label"

        Glist = New GUI.GDBList(Me.lstCurrency, UpgradeSupport.GDataGDGlobal_definst.GD.DSN, SqlExtra, "Label", "TCode")
        ' Preselects the operation's current currency code.
        Me.lstCurrency.SelectedValue = GGlobal.SOperation.CurrencyCode.Value
        Me.lstCurrency.Focus()
        loadMessage()
        UpdateContext()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        GGlobal.SOperation.CurrencyCode.Value = CStr(Me.lstCurrency.SelectedValue)
        Me.Close()
    End Sub

    Private Sub UpdateContext()
        ' Keeps OK disabled while no row is selected.
        Me.cmdOK.Enabled = (Me.lstCurrency.SelectedIndex > -1)
    End Sub

    Private Sub lstCurrency_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCurrency.SelectedIndexChanged
        UpdateContext()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class
