' Shows a read-only summary of the sale balance. On load, the label captions come from message
' group 35. The global sale object then supplies the sale, payment and commission totals, and the
' balance is computed as payment plus commission minus sale. All four values are shown in the main
' currency format, with the balance marked red when it does not display as zero.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports System.Drawing

#Region "frmBalance"
Friend Class frmBalance
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each value is passed as the message index within group 35, counting up from ETitle1 = 0, so
    ''' reordering members changes which caption each label receives.
    ''' </summary>
    Private Enum ELabel

        ETitle1 = 0
        ESale
        EPayment
        EDifference
        EBalance
        EOK
    End Enum

	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click

		Me.Close()
		
	End Sub
	
	Private Sub frmBalance_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim TotComm As Double
		Dim TotSale As Double
		Dim TotPay As Double
		
		' Example: sale 100, payment 80, commission 20 gives balance 0 (black), while payment 90
		' gives 10 (red).
		Dim TotBalance As Double

		'Charge les labels
		loadMessage()
		'recherche les valeurs de balance
		UpgradeSupport.GSaleGSLGlobal_definst.GSL.CalculateBalance(TotSale, TotPay, TotComm)
		'calcule la balance
		TotBalance = TotPay + TotComm - TotSale
		'Affichage des valeurs avec le format de la monnaie principale
		LblValueSale.Text = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(TotSale)
		LblValuePayment.Text = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(TotPay)
		LblValueDifference.Text = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(TotComm)
		LblValueBalance.Text = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(TotBalance)
		
		' Compared in the currency format, so a rounding remainder that shows as zero stays black.
		If UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(System.Math.Abs(TotBalance)) <> UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(0) Then
			LblValueBalance.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(255, 0, 0))
			LblBalance.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(255, 0, 0))
		Else
			LblValueBalance.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(0, 0, 0))
			LblBalance.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(0, 0, 0))
		End If

	End Sub
	
	Private Sub loadMessage()

		LblSale.Text = GGlobal.MMessage.FindMessage(35, ELabel.ESale)
		LblPayment.Text = GGlobal.MMessage.FindMessage(35, ELabel.EPayment)
		LblDifference.Text = GGlobal.MMessage.FindMessage(35, ELabel.EDifference)
		LblBalance.Text = GGlobal.MMessage.FindMessage(35, ELabel.EBalance)

		' These zeros remain visible only until frmBalance_Load overwrites them with the formatted
		' totals.
		LblValueSale.Text = "0"
		LblValuePayment.Text = "0"
		LblValueDifference.Text = "0"
		LblValueBalance.Text = "0"

		CmdOk.Text = GGlobal.MMessage.FindMessage(35, ELabel.EOK)
		
	End Sub
	
End Class
#End Region
