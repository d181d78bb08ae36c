' A modeless search window that finds sale records by an extra-info code and value, then moves the
' sale grid on frmSale to each match in turn. On load it sets the captions, binds the code combo
' to a MoreInfo query, and fills the value list with the distinct infos stored for the selected
' code. A search keeps an open recordset, its match count and a position index. The Next button
' follows the Search flag, which is set only when more than one match is found and is cleared
' whenever either combo changes. Closing releases the combo connection and the recordset.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Friend Class frmSearchMoreInfo
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' True while further matches remain to step through; UpdateContext copies it onto
	''' CmdNext.Enabled.
	''' </summary>
	Dim Search As Boolean

	''' <summary>
	''' SearchNbr is the match count, SearchResult the recordset sitting on the current match, and
	''' indice the zero-based index of that match.
	''' </summary>
	Dim SearchNbr As Integer, SearchResult As DAO.Recordset, indice As Short
	
	Private Enum ELabel
		ETitle = 0
		EMoreInfo
		EValue
		ESearch
		ENext
		ECancel
		EHelp
	End Enum
	
	'===================================================================
	' Launch Method : Shows or Creates Me
	'===================================================================
	Public Shared Sub ShowMe()
		' Static keeps one instance across calls, so a later call restores and raises the open
		' window; only a missing or disposed instance is replaced by a new one.
		Static voFrm As frmSearchMoreInfo
		
		If Not voFrm Is Nothing Then
			If Not voFrm.IsDisposed Then
				' Window may have been already loaded: Set The focus and put it on top
				With voFrm
					.WindowState = System.Windows.Forms.FormWindowState.Normal
					.BringToFront()
				End With
				Exit Sub
			End If
		End If
		' First call to the screen: it has to be loaded
		voFrm = New frmSearchMoreInfo
		voFrm.Show()
	End Sub
	
	Private Sub CmbValue_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbValue.SelectedIndexChanged
		Search = False
		Call UpdateContext()
	End Sub
	
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
		frmSale.DefInstance.TDBGridSale.Styles.Item("HighlightRow").ForeColor = System.Drawing.Color.Black
		frmSale.DefInstance.TDBGridSale.Styles.Item("Selected").ForeColor = System.Drawing.Color.Black
		frmSale.DefInstance.TDBGridSale.Refresh()
		Me.Close()
	End Sub
	
	Private Sub CmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdHelp.Click
		GGlobal.UI.Help.DisplayTopic(Me.Handle.ToInt32, "GUISale_Search.htm")
	End Sub
	
	Private Sub CmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdNext.Click
		Dim nInternalRef As Integer
		
		' The index and the recordset advance together. With 3 matches, indice goes 0, 1, 2, and
		' at 2 (SearchNbr - 1) Next is disabled because the last match is shown.
		indice = indice + 1
		
		If indice < SearchNbr Then
			SearchResult.MoveNext()
			nInternalRef = SearchResult.Fields.Item("InternalRef").Value
			' The grid's highlight and selection text colours are reset to black before the grid
			' is moved to the next match.
			frmSale.DefInstance.TDBGridSale.Styles.Item("HighlightRow").ForeColor = System.Drawing.Color.Black
			frmSale.DefInstance.TDBGridSale.Styles.Item("Selected").ForeColor = System.Drawing.Color.Black
			frmSale.DefInstance.TDBGridSale.Refresh()
			frmSale.DefInstance.GridPosition(nInternalRef)
		End If
		
		If indice = SearchNbr - 1 Then
			Search = False
			Call UpdateContext()
		End If
	End Sub
	
	Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSearch.Click
		Dim SMoreInfo As New GBasic.GBString
		Dim SValue As New GBasic.GBString
		
		SMoreInfo.Value = GComboMoreInfo.Text
		SValue.Value = CmbValue.Text
		
		' On the first search SearchResult is still Nothing, so any error from Close is ignored.
		On Error Resume Next
		SearchResult.Close()
		On Error GoTo 0
		Search = False
		Call UpdateContext()
		
		' SearchResult and SearchNbr are filled by reference with the matching rows and their
		' count.
		Dim Found As Boolean = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindSSaleMoreInfoWithInfo(SMoreInfo, SValue, SearchResult, SearchNbr)
		
		If Found Then
            ' A single match leaves Next disabled. An index of 0 marks the first record, which is
            ' where the grid is positioned.
            If SearchNbr > 1 Then Search = True
            indice = 0
			Dim nInternalRef As Integer = SearchResult.Fields.Item("InternalRef").Value
			Call UpdateContext()
			frmSale.DefInstance.GridPosition(nInternalRef)
		End If
	End Sub
	
	Private Sub frmSearchMoreInfo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Search = False
		Call UpdateContext()
		Call LoadMessage()
		Call LoadGCombo()
		Call LoadComboValue()
	End Sub
	
	Private Sub frmSearchMoreInfo_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		' Errors are ignored here because SearchResult is Nothing when no search ran.
		On Error Resume Next
		GComboMoreInfo.GConnectClose()
		SearchResult.Close()
		Call Dispose()
	End Sub
	
	Private Sub LoadMessage()
		' Each caption is looked up by message group and index, with the indexes following the
		' ELabel order from title to help.
		Me.Text = GGlobal.MMessage.FindMessage(36, 0)
		LblMoreInfo.Text = GGlobal.MMessage.FindMessage(36, 1)
		LblValue.Text = GGlobal.MMessage.FindMessage(36, 2)
		CmdSearch.Text = GGlobal.MMessage.FindMessage(36, 3)
		CmdNext.Text = GGlobal.MMessage.FindMessage(36, 4)
		CmdCancel.Text = GGlobal.MMessage.FindMessage(36, 5)
		CmdHelp.Text = GGlobal.MMessage.FindMessage(36, 6)
	End Sub

    Private Sub LoadGCombo()
        Dim VBSSQL As String
        Dim VBAVisible As New GBasic.GBBoolean

        VBAVisible.Value = True

        ' The trimmed code becomes the bound value and "code label" the shown text. Rows are
        ' limited to the current company and to visible entries, with the boolean written for the
        ' database type.
        VBSSQL = "SELECT LTRIM(rtrim(Code)) AS GCCode, Code+' '+Label AS GCLabel"
        VBSSQL = VBSSQL & " FROM MoreInfo"
        VBSSQL = VBSSQL & " WHERE CompanyCode" & GGlobal.UI.CompanyCode.VBtoSQLEgal
        VBSSQL = VBSSQL & " AND Visible=" & VBAVisible.VBtoSQL(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType)

        GComboMoreInfo.DSN = UpgradeSupport.GDataGDGlobal_definst.GD.DSN
        GComboMoreInfo.SQL = VBSSQL
        GComboMoreInfo.BoundColumn = "GCCode"
        GComboMoreInfo.ListField = "GCLabel"
    End Sub

    Private Sub LoadComboValue()
        Dim SSQL As String
        Dim SValue As New GBasic.GBString
        Dim RSData As DAO.Recordset = Nothing, nRecords As Integer
        Dim i As Short, Item As String

        ' The value list always reflects the code currently shown in GComboMoreInfo.
        SValue.Value = GComboMoreInfo.Text

        SSQL = "SELECT DISTINCT Code AS GCode,Info AS GInfo"
        SSQL = SSQL & " FROM SSaleMoreInfo"
        SSQL = SSQL & " WHERE Code" & SValue.VBtoSQLEgal

        UpgradeSupport.GSaleGSLGlobal_definst.GSL.ExecuteQueryWithResult(SSQL, RSData, nRecords)

        CmbValue.Items.Clear()
        For i = 0 To CmbValue.Items.Count - 1
            CmbValue.Items.RemoveAt(i)
        Next i

        ' This loop reads nRecords rows in order, moving to the next one after each row is read.
        For i = 0 To nRecords - 1
            Item = Trim(RSData.Fields.Item("GInfo").Value)
            CmbValue.Items.Add(Item)
            RSData.MoveNext()
        Next i

        If Not RSData Is Nothing Then RSData.Close()
    End Sub

    ''' <summary>
    ''' A new code makes the current search stale and needs a fresh value list.
    ''' </summary>
    Private Sub GComboMoreInfo_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboMoreInfo.Change
        Search = False
        Call UpdateContext()
        Call LoadComboValue()
    End Sub

    Private Sub UpdateContext()
        CmdNext.Enabled = Search
    End Sub
End Class
