Imports GSDControl

''' <summary>
''' The cards that the gates refuse for a company: Block asks for a card (its chip as
''' "&lt;chip type&gt;-&lt;chip id&gt;") and why; Unblock lets the selected card in again.
''' </summary>
Friend Class frmBlocked
    Inherits Form

    ''' <summary>
    ''' The company whose blocked cards are listed, blocked and unblocked.
    ''' </summary>
    Private ReadOnly m_CompanyCode As String
    ''' <summary>
    ''' This grid is bound to the table from FindBlockedDataCarriers, one row at a time. Unblock
    ''' reads the ChipType and ChipId columns of the current row.
    ''' </summary>
    Private ReadOnly grdBlocked As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
        .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}

    Public Sub New(ByVal CompanyCode As String)
        m_CompanyCode = CompanyCode
        ' CurrentAccessControl is read straight away. ShowBlocked opens this window only when it
        ' is not Nothing.
        Text = "Blocked keycards - " & GAccessControl.CurrentAccessControl.Label
        ClientSize = New Drawing.Size(560, 320)
        StartPosition = FormStartPosition.CenterScreen
        MinimizeBox = False
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
        Dim cmdClose As New Button With {.Text = "Close", .AutoSize = True}
        Dim cmdUnblock As New Button With {.Text = "Unblock", .AutoSize = True}
        Dim cmdBlock As New Button With {.Text = "Block", .AutoSize = True}
        AddHandler cmdClose.Click, Sub() Close()
        AddHandler cmdBlock.Click, AddressOf Block
        AddHandler cmdUnblock.Click, AddressOf Unblock
        ' The RightToLeft flow puts Close at the right edge, then Unblock, then Block.
        buttons.Controls.AddRange({cmdClose, cmdUnblock, cmdBlock})
        Controls.Add(grdBlocked)
        Controls.Add(buttons)
        CancelButton = cmdClose
        ' The grid is filled when the window opens, and again by Answer after each Block or
        ' Unblock.
        RefreshList()
    End Sub

    Private Sub RefreshList()
        grdBlocked.DataSource = GAccessControl.CurrentAccessControl.FindBlockedDataCarriers(m_CompanyCode)
    End Sub

    ''' <summary>Shows the server's refusal, if any.</summary>
    Private Sub Answer(ByVal Validation As ValidationView)
        ' A refusal shows its Message. The list is refreshed in either case, so the grid shows
        ' what the server holds after each attempt.
        If Not Validation.Value Then MsgBox(Validation.Message, MsgBoxStyle.Exclamation, Text)
        RefreshList()
    End Sub

    Private Sub Block(ByVal sender As Object, ByVal e As EventArgs)
        Dim card As String = InputBox("Keycard (chip type-chip id)", Text).Trim()
        ' Input without a hyphen, such as the empty answer InputBox gives on Cancel, stops here
        ' before the reason is asked for.
        If Not card.Contains("-") Then Return
        Dim reason As String = InputBox("Reason", Text)
        ' The text is split at the first hyphen. Val reads the leading number as the chip type,
        ' and the rest, hyphens included, is the chip id. For example, "3-AB-01" gives chip type 3
        ' and id "AB-01".
        Answer(GAccessControl.CurrentAccessControl.BlockDataCarrier(m_CompanyCode, New DataCarrierIdView(CInt(Val(card.Substring(0, card.IndexOf("-")))), card.Substring(card.IndexOf("-") + 1)), reason))
    End Sub

    Private Sub Unblock(ByVal sender As Object, ByVal e As EventArgs)
        ' With no current row, nothing happens.
        If grdBlocked.CurrentRow Is Nothing Then Return
        Dim row As DataRowView = DirectCast(grdBlocked.CurrentRow.DataBoundItem, DataRowView)
        Answer(GAccessControl.CurrentAccessControl.UnblockDataCarrier(m_CompanyCode, New DataCarrierIdView(CInt(row("ChipType")), CStr(row("ChipId")))))
    End Sub
End Class
