' Lets the user find sale operations by contract customer, by voucher or by both, and moves the
' sale grid on the main sale form to each match in turn. Loading sets up the customer combo's
' query and fills the voucher list. A search replaces the shared recordset SearchResult and its
' count SearchNbr, positions the grid on the first match, and enables Next only when more than one
' match exists. Next walks the recordset, with indice as the position, and resets the grid's
' highlight colours before each move. Closing releases the combo connection and the recordset.
Option Strict Off
Option Explicit On
Imports DAO
Friend Class frmSearchCustomer
    Inherits System.Windows.Forms.Form
    '-- Variables
    Private Search As Boolean
    ''' <summary>
    ''' SearchNbr, SearchResult and indice together describe the current result set: the row count,
    ''' the open recordset and the zero-based position of the row the grid shows.
    ''' </summary>
    Private SearchNbr As Integer
    Private SearchResult As Recordset
    Private indice As Short
    Private Enum ELabel
        ETitle
        ECustomer
        EVoucher
        ESearch
        ENext
        ECancel
        EHelp
    End Enum
	Private Sub CmbVoucher_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbVoucher.SelectedIndexChanged
        ' Changing the voucher invalidates the current result set, so Next stays disabled until a
        ' new search is run.
        Search = False
        UpdateContext()
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        ' Resets the highlight colours the search may have left on the sale grid before the form
        ' closes.
        frmSale.DefInstance.TDBGridSale.Styles("HighlightRow").ForeColor = Color.Black
        frmSale.DefInstance.TDBGridSale.Styles("Selected").ForeColor = Color.Black
        frmSale.DefInstance.TDBGridSale.Refresh()
        Me.Close()
	End Sub
    Public Shared Sub ShowMe()
        ' The static local keeps one instance across calls. A disposed form is replaced, and an
        ' open one is restored and brought forward.
        Static ag As frmSearchCustomer
        If ag Is Nothing OrElse ag.IsDisposed Then
            ag = New frmSearchCustomer
            ag.Show()
        Else
            With ag
                .WindowState = FormWindowState.Normal
                .BringToFront()
            End With
        End If
    End Sub
	Private Sub CmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdHelp.Click
        GGlobal.UI.Help.DisplayTopic(Me.Handle.ToInt32, "GUISale_Search.htm")
	End Sub
	
    Private Sub CmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdNext.Click
        Dim IRef As Integer
        ' Example: with SearchNbr = 3, clicks take indice from 0 to 1 and from 1 to 2, each moving
        ' to the next row. At 2 the second check disables Next, so the recordset is not moved past
        ' its last row.
        indice = indice + 1
        If indice < SearchNbr Then
            SearchResult.MoveNext()
            IRef = CInt((SearchResult.Fields("InternalRef").Value))
            frmSale.DefInstance.TDBGridSale.Styles("HighlightRow").ForeColor = Color.Black
            frmSale.DefInstance.TDBGridSale.Styles("Selected").ForeColor = Color.Black
            frmSale.DefInstance.TDBGridSale.Refresh()
            frmSale.DefInstance.GridPosition(IRef)
        End If
        If indice = SearchNbr - 1 Then
            Search = False
            UpdateContext()
        End If
    End Sub
	
    Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSearch.Click
        Dim IRef As Integer
        Dim tmpCustomerCode, tmpVoucher As New GBasic.GBString
        Dim ExecFlag As Boolean = False
        Search = False
        ' Nothing is searched when both fields are empty, but UpdateContext still runs and
        ' disables Next.
        If GComboCustomer.Text <> "" Or CmbVoucher.Text <> "" Then
            tmpCustomerCode.Value = GComboCustomer.Text
            tmpVoucher.Value = CmbVoucher.Text
            ' The previous recordset may be Nothing or already closed, so errors from closing it
            ' are ignored.
            On Error Resume Next
            SearchResult.Close()
            On Error GoTo 0
            ExecFlag = GSaleGSLGlobal_definst.GSL.FindSOperationWithCustomerVoucher(tmpCustomerCode, tmpVoucher, SearchResult, SearchNbr)
            If ExecFlag Then
                ' With a single match, Search stays false and Next stays disabled, but the grid is
                ' still positioned on that match.
                If SearchNbr > 1 Then Search = True
                indice = 0
                IRef = CInt((SearchResult.Fields("InternalRef").Value))
                frmSale.DefInstance.GridPosition(IRef)
            End If
        End If
        UpdateContext()
    End Sub
	
	Private Sub frmSearchCustomer_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Search = False
		UpdateContext()
        LoadMessage()
        LoadGCombo()
        LoadComboValue()
	End Sub
    Private Sub frmSearchCustomer_Closed(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Closed
        ' Errors are ignored so that a missing recordset or connection does not stop disposal.
        On Error Resume Next
        GComboCustomer.GConnectClose()
        SearchResult.Close()
        MyBase.Dispose()
    End Sub
    Private Sub LoadMessage()
        Me.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDSearchCustomer, ELabel.ETitle)
        LblCustomer.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDSearchCustomer, ELabel.ECustomer)
        LblVoucher.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDSearchCustomer, ELabel.EVoucher)
        CmdSearch.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDSearchCustomer, ELabel.ESearch)
        CmdNext.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDSearchCustomer, ELabel.ENext)
        CmdCancel.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDSearchCustomer, ELabel.ECancel)
        CmdHelp.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDSearchCustomer, ELabel.EHelp)

    End Sub
    Private Sub LoadGCombo()
        Dim SQLString As String
        ' The combo binds to the trimmed code and displays the code followed by the name. The
        ' company setting picks whether the list is sorted by code or by name.
        SQLString = "SELECT LTRIM(rtrim(Code)) AS GCode, Code+' '+Name AS GLabel"
        SQLString = SQLString & " FROM ContractCustomer ORDER BY"
        If GGlobal.UI.Company.B2BOrderBy = GData.GDeclaration.EOrderContractCustomer.ByCode Then
            SQLString = SQLString & " Code"
        Else
            SQLString = SQLString & " Name"
        End If
        GComboCustomer.DSN = GDataGDGlobal_definst.GD.DSN
        GComboCustomer.SQL = SQLString
        GComboCustomer.BoundColumn = "GCode"
        GComboCustomer.ListField = "GLabel"
    End Sub
    Private Sub LoadComboValue()
        Dim Voucher As GBasic.GBString
        Dim I As Short
        Dim NbVal As Integer
        Dim tmpStr, tmpVoucher As String
        Dim Rs As Recordset = Nothing
        'Exec query
        Voucher = New GBasic.GBString
        ' Vouchers are limited to the two automatic-return operation types. When a customer is
        ' already entered, they are also limited to that customer's operations.
        If GComboCustomer.Text <> "" Then
            Voucher.Value = GComboCustomer.Text
            tmpStr = "SELECT DISTINCT Voucher AS GVoucher"
            tmpStr = tmpStr & " FROM SOperation "
            tmpStr = tmpStr & " WHERE ContractCustomerCode" & Voucher.VBtoSQLEgal
            tmpStr = tmpStr & " AND Voucher IS NOT NULL"
            tmpStr = tmpStr & " AND (OperationType = " & CStr(GSale.GDeclaration.EOperation.EOPAutomaticReturn)
            tmpStr = tmpStr & " OR OperationType= " & CStr(GSale.GDeclaration.EOperation.EOPAutomaticReturnNotCounted)
            tmpStr = tmpStr & " ) "
        Else
            tmpStr = "SELECT DISTINCT Voucher AS GVoucher"
            tmpStr = tmpStr & " FROM SOperation "
            tmpStr = tmpStr & " WHERE Voucher IS NOT NULL"
            tmpStr = tmpStr & " AND ( OperationType = " & CStr(GSale.GDeclaration.EOperation.EOPAutomaticReturn)
            tmpStr = tmpStr & " OR OperationType= " & CStr(GSale.GDeclaration.EOperation.EOPAutomaticReturnNotCounted)
            tmpStr = tmpStr & " ) "
        End If
        GSaleGSLGlobal_definst.GSL.ExecuteQueryWithResult(tmpStr, Rs, NbVal)
        'Alimentation de L'objet combo
        CmbVoucher.Items.Clear()
        I = 0
        While I < CmbVoucher.Items.Count
            CmbVoucher.Items.RemoveAt(I)
            I = I + 1
        End While
        I = 0
        ' NbVal rows are read in order, and each row becomes one combo item.
        While I < NbVal
            tmpVoucher = CStr(Rs.Fields("GVoucher").Value)
            CmbVoucher.Items.Add(tmpVoucher)
            Rs.MoveNext()
            I = I + 1
        End While
        ' Rs is closed only if the query returned a recordset.
        If Not Rs Is Nothing Then
            Rs.Close()
        End If
    End Sub
    Private Sub UpdateContext()
        CmdNext.Enabled = Search
    End Sub
End Class
