' Searches sale records by a chosen more-info code and value, then steps the sale grid on frmSale
' through the matches. Choosing a code in GComboMoreInfo reloads the value list from
' SSaleMoreInfo. Search runs FindSSaleMoreInfoWithInfo, keeps the returned recordset and match
' count, and positions the grid on the first match's InternalRef. Next then advances that same
' recordset. The Search flag, indice and SearchResult are shared by these handlers, and
' UpdateContext enables Next only while Search is true.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmSearchVoucher
	Inherits System.Windows.Forms.Form

    Private Enum ELabel
        ETitle
        EMoreInfo
        EValue
        ESearch
        ENext
        ECancel
        EHelp
    End Enum

    Dim Search As Boolean
	Dim SearchNbr As Integer
	Dim SearchResult As DAO.Recordset
    ''' <summary>
    ''' Zero-based position of the displayed match within SearchResult, compared against SearchNbr
    ''' to know when the matches run out.
    ''' </summary>
    Dim indice As Short
	
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        frmSale.DefInstance.TDBGridSale.Styles("HighlightRow").ForeColor = Color.Black
        frmSale.DefInstance.TDBGridSale.Styles("Selected").ForeColor = Color.Black
        frmSale.DefInstance.TDBGridSale.Refresh()
        Me.Close()
    End Sub
	
    Private Sub CmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdHelp.Click
        GGlobal.UI.Help.DisplayTopic(Me.Handle.ToInt32, "GUISale_Search.htm")
    End Sub
	
    Private Sub CmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdNext.Click
        Dim NRow As Integer
        indice = indice + 1
        ' With SearchNbr = 3 the first match is at indice 0, so Next moves to 1 and then 2. A
        ' third press gives 3, which is not below 3, so Next is disabled instead of moving past
        ' the last record.
        If (indice < SearchNbr) Then
            SearchResult.MoveNext()
            NRow = SearchResult.Fields("InternalRef").Value

            frmSale.DefInstance.TDBGridSale.Styles("HighlightRow").ForeColor = Color.Black
            frmSale.DefInstance.TDBGridSale.Styles("Selected").ForeColor = Color.Black
            frmSale.DefInstance.TDBGridSale.Refresh()
            frmSale.DefInstance.GridPosition(NRow)
        Else
            Search = False
            UpdateContext()
        End If
    End Sub


    ' display the row with this information
    Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSearch.Click

        Dim NBooking As Integer
        Dim Ok As Boolean
        Dim BoolMore As New GBasic.GBString
        Dim BoolValue As New GBasic.GBString
        BoolMore.Value = GComboMoreInfo.Text
        BoolValue.Value = Me.CmbValue.Text
        ' The previous recordset may be unset or already closed, so errors from Close are ignored
        ' and a new search can always start.
        On Error Resume Next
        SearchResult.Close()
        On Error GoTo 0
        ' Only a successful call touches Search and indice. On failure the previous state and the
        ' Next button stay as they were.
        Ok = GSaleGSLGlobal_definst.GSL.FindSSaleMoreInfoWithInfo(BoolMore, BoolValue, SearchResult, SearchNbr)
        If Ok Then
            Search = True
            indice = 0
            NBooking = SearchResult.Fields("InternalRef").Value
            UpdateContext()
            frmSale.DefInstance.GridPosition(NBooking)
        End If
    End Sub

    ''' <summary>
    ''' UpdateContext runs first so Next starts disabled. LoadGCombo configures the combo before
    ''' LoadComboValue reads its Text.
    ''' </summary>
    Private Sub frmSearchVoucher_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Search = False
        UpdateContext()
        LoadMessage()
        LoadGCombo()
        LoadComboValue()
    End Sub

    Private Sub frmSearchVoucher_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        ' Errors are ignored here because SearchResult may never have been opened if no search was
        ' run.
        On Error Resume Next
        GComboMoreInfo.GConnectClose()
        SearchResult.Close()
        On Error GoTo 0
        Me.Dispose()
    End Sub

    ' Load messages
    Private Sub LoadMessage()

        Me.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDSearchVoucher, ELabel.ETitle)
        LblMoreInfo.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDSearchVoucher, ELabel.EMoreInfo)
        LblValue.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDSearchVoucher, ELabel.EValue)
        CmdSearch.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDSearchVoucher, ELabel.ESearch)
        CmdNext.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDSearchVoucher, ELabel.ENext)
        CmdCancel.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDSearchVoucher, ELabel.ECancel)
        CmdHelp.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDSearchVoucher, ELabel.EHelp)
    End Sub
	
    Private Sub LoadGCombo()
        Dim SQLString As String
        ' The aliases GCCode and GCLabel must match the BoundColumn and ListField names set below.
        SQLString = "select code as GCCode, label as GCLabel"
        SQLString = SQLString & " from MoreInfo "
        GComboMoreInfo.DSN = GDataGDGlobal_definst.GD.DSN
        GComboMoreInfo.SQL = SQLString
        GComboMoreInfo.BoundColumn = "GCCode"
        GComboMoreInfo.ListField = "GCLabel"
    End Sub

    Private Sub LoadComboValue()
        Dim SQLString As String
        Dim MyResult As DAO.Recordset = Nothing
        Dim NBRow As Integer
        Dim i As Short
        Dim TmpValue As String
        Dim MoreInfo As New GBasic.GBString
        MoreInfo.Value = GComboMoreInfo.Text
        SQLString = "SELECT Code AS GCode,info as GInfo"
        SQLString = SQLString & " FROM SSaleMoreInfo "
        ' The WHERE condition is completed from the currently selected code through VBtoSQLEgal.
        SQLString = SQLString & " WHERE Code" & MoreInfo.VBtoSQLEgal
        GSaleGSLGlobal_definst.GSL.ExecuteQueryWithResult((SQLString), MyResult, NBRow)


        CmbValue.Items.Clear()
        For i = 0 To CmbValue.Items.Count - 1
            CmbValue.Items.RemoveAt(i)
        Next i
        ' Reads exactly NBRow records, moving forward one per pass. When NBRow is 0 the value list
        ' stays empty.
        For i = 0 To NBRow - 1
            TmpValue = MyResult.Fields("GInfo").Value
            CmbValue.Items.Add((TmpValue))
            MyResult.MoveNext()
        Next i
        If Not MyResult Is Nothing Then
            MyResult.Close()
        End If
    End Sub
	
    ''' <summary>
    ''' A new code invalidates the current match list, so Next is disabled and the values are
    ''' reloaded for that code.
    ''' </summary>
    Private Sub GComboMoreInfo_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboMoreInfo.Change
        Search = False
        UpdateContext()
        LoadComboValue()
    End Sub
	
	
    Private Sub UpdateContext()
        If (Search) Then
            CmdNext.Enabled = True
        Else
            CmdNext.Enabled = False
        End If
    End Sub
End Class
