' A search dialog that finds sale payments by payment type, amount, more-info code and value, and
' moves the sale grid on frmSale to each match. cmdSearch_Click fills the shared SearchResult
' recordset and SearchNbr, and shows the first hit. cmdNext_Click then walks the recordset using
' the indice cursor. The Search flag, applied by UpdateContext, decides whether Next is enabled.
' The combos cascade: a payment change reloads the more-info list, and a more-info change reloads
' the value list. Any criteria change clears Search.
Option Strict Off
Option Explicit On
Partial Friend Class frmSearchPayment
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Each value is a caption index passed with 58 to FindMessage in LoadMessage, so renumbering
	''' changes which caption each control gets.
	''' </summary>
	Private Enum ELabel
		ETitle = 0
		EMoreInfo = 1
		EValue = 2
		ESearch = 3
		ENext = 4
		ECancel = 5
		EHelp = 6
		EPayment = 7
		EFrameMoreInfo = 8
		ElblAmount = 9
	End Enum 
	
	''' <summary>
	''' True only while a multi-record result still has records left for Next to visit.
	''' </summary>
	Private Search As Boolean
    Private SearchNbr As Integer
    Private SearchResult As DAO.Recordset
	
	''' <summary>
	''' Zero-based position of the grid's current match within SearchResult.
	''' </summary>
	Private indice As Short
	'=======================================================================
	Private Shared ai As frmSearchPayment
	''' <summary>
	''' Keeps a single instance: it is created again only when absent or disposed (the Closed
	''' handler disposes it), otherwise the open one is restored and raised.
	''' </summary>
	Public Shared Sub ShowMe()
		'Nom : ShowMe
		If ai Is Nothing OrElse ai.IsDisposed Then
			ai = New frmSearchPayment()
			ai.Show()
		Else
			With ai
				.WindowState = System.Windows.Forms.FormWindowState.Normal
				.BringToFront()
			End With
		End If
	End Sub
	
	
	Private Sub CmbValue_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbValue.SelectedIndexChanged
		Search = False
		UpdateContext()
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        ' The highlight styles are set back to black before closing, the same reset cmdNext_Click
        ' does before each move.
        frmSale.DefInstance.TDBGridSale.Styles.Item("HighlightRow").ForeColor = System.Drawing.Color.Black
        frmSale.DefInstance.TDBGridSale.Styles.Item("Selected").ForeColor = System.Drawing.Color.Black
        Call frmSale.DefInstance.TDBGridSale.Refresh()
		Me.Close()
	End Sub
	
	Private Sub CmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdHelp.Click
		
		'Gestion Aide
		GGlobal.UI.Help.DisplayTopic(Me.Handle.ToInt32(), "GUISale_Search.htm")
		
	End Sub
	
	Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdNext.Click
		
		Dim IntRef As Integer
		' With SearchNbr = 3, the search leaves indice at 0; the first Next makes it 1 and moves
		' to the second record; the second makes it 2, moves to the third, and equals SearchNbr -
		' 1, so Next is disabled.
		indice = indice + 1
		If indice < SearchNbr Then
			SearchResult.MoveNext()
			IntRef = SearchResult.Fields("InternalRef").Value
            frmSale.DefInstance.TDBGridSale.Styles.Item("HighlightRow").ForeColor = System.Drawing.Color.Black
            frmSale.DefInstance.TDBGridSale.Styles.Item("Selected").ForeColor = System.Drawing.Color.Black
            Call frmSale.DefInstance.TDBGridSale.Refresh()
            Call frmSale.DefInstance.GridPosition(IntRef)
		End If
		If indice = SearchNbr - 1 Then
			Search = False
			UpdateContext()
		End If
		
	End Sub
	
	Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSearch.Click
		
		Dim Nbr As Integer
		Dim MoreInfoCode As GBasic.GBString
		Dim MoreInfoValue As GBasic.GBString
		Dim PaymentCode As GBasic.GBString
		Dim Amount As GBasic.GBDouble
		Dim IntRef As Integer
		Dim result As Boolean
		
		MoreInfoCode = New GBasic.GBString
		MoreInfoValue = New GBasic.GBString
		PaymentCode = New GBasic.GBString
		
		
		PaymentCode.Value = GComboPayment.Text
		MoreInfoCode.Value = GComboMoreInfo.Text
		MoreInfoValue.Value = CmbValue.Text
		
		' Errors are ignored because SearchResult is Nothing before the first search.
		On Error Resume Next
		SearchResult.Close()
		On Error GoTo 0
		
		' An empty amount leaves Amount as Nothing, and it is passed that way to the finder.
		If Not GnumAmount.Text = "" Then
			Amount = New GBasic.GBDouble
			Amount.Value = CDbl(GnumAmount.Text)
		End If
		result = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindSPaymentMoreInfoWithInfo(PaymentCode, Amount, MoreInfoCode, MoreInfoValue, SearchResult, SearchNbr)
		
		If result Then
			' Next is offered only when there is more than one match; a single match is simply
			' shown.
			If SearchNbr > 1 Then
				Search = True
			Else
				Search = False
			End If
			indice = 0
			IntRef = SearchResult.Fields("InternalRef").Value
			UpdateContext()
            Call frmSale.DefInstance.GridPosition(IntRef)
		End If
		
	End Sub
	
	''' <summary>
	''' Captions and combo sources are set before LoadComboValue, which reads GComboMoreInfo.Text
	''' (still empty here).
	''' </summary>
	Private Sub frmSearchPayment_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		GnumAmount.ViewFormat = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.GetFormatCurr(True)
		Search = False
		UpdateContext()
		LoadMessage()
		LoadGComboPayment()
		LoadGCombo()
		LoadComboValue()
	End Sub
	
	Private Sub frmSearchPayment_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		' Errors are suppressed so closing works even when no search was run.
		On Error Resume Next
		GComboPayment.GConnectClose()
		GComboMoreInfo.GConnectClose()
		SearchResult.Close()
		Dispose()
	End Sub
	Private Sub LoadMessage()
		
		Me.Text = GGlobal.MMessage.FindMessage(58, ELabel.ETitle)
		LblMoreInfo.Text = GGlobal.MMessage.FindMessage(58, ELabel.EMoreInfo)
		LblValue.Text = GGlobal.MMessage.FindMessage(58, ELabel.EValue)
		CmdSearch.Text = GGlobal.MMessage.FindMessage(58, ELabel.ESearch)
		CmdNext.Text = GGlobal.MMessage.FindMessage(58, ELabel.ENext)
		CmdCancel.Text = GGlobal.MMessage.FindMessage(58, ELabel.ECancel)
		CmdHelp.Text = GGlobal.MMessage.FindMessage(58, ELabel.EHelp)
		lblPayment.Text = GGlobal.MMessage.FindMessage(58, ELabel.EPayment)
		frameMoreInfo.Text = GGlobal.MMessage.FindMessage(58, ELabel.EFrameMoreInfo)
		lblAmount.Text = GGlobal.MMessage.FindMessage(58, ELabel.ElblAmount)
		
	End Sub
	Private Sub LoadGComboPayment()
		
		Dim stSQL As String
		
		' The trimmed code is the bound value; "code label" is the displayed text.
		stSQL = "SELECT DISTINCT LTRIM(rtrim(Code)) AS GCCode,Code+' '+Label AS GCLabel"
		stSQL = stSQL & " FROM PaymentType "
		GComboPayment.DSN = UpgradeSupport.GDataGDGlobal_definst.GD.DSN
		GComboPayment.SQL = stSQL
		GComboPayment.BoundColumn = "GCCode"
		GComboPayment.ListField = "GCLabel"
	End Sub
	Private Sub LoadGCombo()
		Dim stSQL As String
		Dim PaymentCode As GBasic.GBString
		
		PaymentCode = New GBasic.GBString
		
		' With no payment chosen, all more-info codes of companies in TmpCDMCompany are listed.
		' Otherwise the list is limited to the selected payment type.
		If GComboPayment.Text = "" Then
			stSQL = "SELECT DISTINCT LTRIM(rtrim(Code)) AS GCCode, Code+' '+Label AS GCLabel"
			stSQL = stSQL & " FROM MoreInfo,PaymentTypeMoreInfo,TmpCDMCompany "
			stSQL = stSQL & " WHERE MoreInfo_CompanyCode = PaymentTypeMoreInfo.CompanyCode"
			stSQL = stSQL & " AND MoreInfo_Code = code "
			stSQL = stSQL & " AND MoreInfo.CompanyCode=TmpCDMCompany.Company_Code "
		Else
			PaymentCode.Value = GComboPayment.Text
			stSQL = "SELECT DISTINCT LTRIM(rtrim(Code)) AS GCCode, Code+' '+Label AS GCLabel"
			stSQL = stSQL & " FROM MoreInfo,PaymentTypeMoreInfo,TmpCDMCompany "
			stSQL = stSQL & " WHERE MoreInfo_CompanyCode = PaymentTypeMoreInfo.CompanyCode"
			stSQL = stSQL & " AND MoreInfo_Code = code "
			stSQL = stSQL & " AND MoreInfo.CompanyCode=TmpCDMCompany.Company_Code "
			' VBtoSQLEgal is appended straight after the column name, so its text supplies the
			' comparison as well as the value.
			stSQL = stSQL & " AND PaymentType_Code" & PaymentCode.VBtoSQLEgal
		End If
		GComboMoreInfo.DSN = UpgradeSupport.GDataGDGlobal_definst.GD.DSN
		GComboMoreInfo.SQL = stSQL
		GComboMoreInfo.BoundColumn = "GCCode"
		GComboMoreInfo.ListField = "GCLabel"
	End Sub
	Private Sub LoadComboValue()
		Dim stSQL As String
		Dim Rs As DAO.Recordset
		Dim value As String
		Dim Nbr As Integer
		
		Rs = Nothing
		' Lists the distinct Info values stored for the selected more-info code.
		stSQL = "SELECT DISTINCT Code AS GCode,Info AS GInfo FROM SPaymentMoreInfo WHERE Code" & GBasic.GBString.VBtoSQLEgal(GComboMoreInfo.Text)
		UpgradeSupport.GSaleGSLGlobal_definst.GSL.ExecuteQueryWithResult(stSQL, Rs, Nbr)
		CmbValue.Items.Clear()
		Dim i As Integer
		' The loop runs Nbr times and advances Rs each pass. Blank values are skipped, and Nbr = 0
		' leaves the list empty.
		For i = 1 To Nbr
			value = GBasic.GBString.ConvertFromSQL(Rs.Fields("GInfo").Value)
			If Not value = "" Then
				CmbValue.Items.Add((value))
			End If
			Rs.MoveNext()
		Next 
		If Not Rs Is Nothing Then
			Rs.Close()
		End If
	End Sub
	
	
	Private Sub GComboMoreInfo_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboMoreInfo.Change
		' The value list depends on the more-info code, and the old result no longer matches the
		' criteria, so both are reset.
		LoadComboValue()
		Search = False
		UpdateContext()
	End Sub
	
	Private Sub UpdateContext()
		If Search = True Then
			CmdNext.Enabled = True
		Else
			CmdNext.Enabled = False
		End If
	End Sub
	
	Private Sub GComboPayment_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboPayment.Change
		' The more-info list is rebuilt for the new payment type and its text cleared, since the
		' old code may not belong to it.
		LoadGCombo()
		GComboMoreInfo.Text = ""
		Search = False
		UpdateContext()
	End Sub
End Class
