Imports GSDControl

''' <summary>
''' The view of a card as read: its serial number, chip and owner, whether the gates refuse it,
''' and its permissions to check, with a button for each action the cashier may take.
''' </summary>
Friend Class frmDisplay
    Inherits Form

    ''' <summary>
    ''' The card as read. HeaderText reads its ids, its owner and its error from it.
    ''' </summary>
    Private ReadOnly m_ReadData As IReaderPermission.ReadPermissionData
    ''' <summary>
    ''' The price group used by the reload check. When it is Nothing, Reload stays disabled.
    ''' </summary>
    Private ReadOnly m_PriceGroup As GData.GPriceGroup
    Private ReadOnly lstPermissions As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .CheckBoxes = True, .FullRowSelect = True}
    ''' <summary>
    ''' Reload is kept out of m_NeedSelection because RefreshButtons also checks the price group for
    ''' it. It has no allowed flag, so it is always visible.
    ''' </summary>
    Private ReadOnly cmdReload As New Button With {.Text = "Reload", .AutoSize = True}
    ''' <summary>
    ''' The buttons of actions on permissions. RefreshButtons enables them only while at least one
    ''' permission is checked.
    ''' </summary>
    Private ReadOnly m_NeedSelection As New List(Of Button)

    ''' <summary>
    ''' Stays RedirectToSales when the window is closed without an action button, for example by its
    ''' close box. Display returns it.
    ''' </summary>
    Public Property Action As GDeclaration.DisplayActionEnum = GDeclaration.DisplayActionEnum.RedirectToSales
    ''' <summary>
    ''' Choose fills it from the checked rows. It stays empty when the window is closed any other
    ''' way.
    ''' </summary>
    Public ReadOnly Property SelectedPermissions As New GPermissionCollection()

    Public Sub New(ByVal ReadData As IReaderPermission.ReadPermissionData, ByVal CompanyCode As String, ByVal Cashier As GData.GCashier, ByVal PriceGroup As GData.GPriceGroup, ByVal AllowPermCancel As Boolean, ByVal AllowPermRefund As Boolean)
        m_ReadData = ReadData
        m_PriceGroup = PriceGroup
        Text = "Card " & ReadData.SerialNumber
        ClientSize = New Drawing.Size(720, 360)
        StartPosition = FormStartPosition.CenterScreen
        MinimizeBox = False

        Dim header As New Label With {.Dock = DockStyle.Top, .Height = 48, .Text = HeaderText(CompanyCode)}
        ' A read error turns the header red, and HeaderText then shows only that error.
        If ReadData.ErrorMessage <> "" Then header.ForeColor = Drawing.Color.Red
        For Each column As String In {"Permission", "Ticket", "Start", "End", "Credit"}
            lstPermissions.Columns.Add(column, If(column = "Permission", 240, 110))
        Next
        For Each permission As PermissionView In ReadData.Permissions
            ' The Ticket column joins the ticket code and usage. The start date is blank unless
            ' known, and the end date is blank at Date.MinValue. Credit shows only for hour or
            ' count control types. Tag keeps the PermissionView.
            Dim item As New ListViewItem({permission.Label, permission.TicketCode & permission.TicketUsage,
                If(permission.IsKnownStartValididityDate, permission.StartValididityDate.ToShortDateString(), ""),
                If(permission.EndValidityDate = Date.MinValue, "", permission.EndValidityDate.ToShortDateString()),
                If(permission.AccessControlType = GAccessControl.AccessControlTypeEnum.ACHour OrElse permission.AccessControlType = GAccessControl.AccessControlTypeEnum.ACCount, CStr(permission.RemainingCredit), "")}) With {.Tag = permission}
            lstPermissions.Items.Add(item)
        Next
        ' Each check or uncheck works out again which buttons are enabled.
        AddHandler lstPermissions.ItemChecked, Sub() RefreshButtons()

        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
        ' Recycling needs a cashier with the SSEraseRecycle right. A Nothing cashier cannot
        ' recycle.
        Dim canRecycle As Boolean = Cashier IsNot Nothing AndAlso Cashier.Allow("SSEraseRecycle")
        buttons.Controls.Add(ActionButton("Close", GDeclaration.DisplayActionEnum.RedirectToSales, True, False))
        buttons.Controls.Add(ActionButton("Read again", GDeclaration.DisplayActionEnum.EDARetry, True, False))
        ' Recycling the whole card also needs a card read without error. It does not need any
        ' checked permission.
        buttons.Controls.Add(ActionButton("Recycle card", GDeclaration.DisplayActionEnum.EDARecycle, canRecycle AndAlso ReadData.ErrorMessage = "", False))
        buttons.Controls.Add(ActionButton("Recycle permissions", GDeclaration.DisplayActionEnum.EDARecyclePerm, canRecycle, True))
        buttons.Controls.Add(ActionButton("Cancel permissions", GDeclaration.DisplayActionEnum.EDACancelPerm, AllowPermCancel, True))
        buttons.Controls.Add(ActionButton("Refund", GDeclaration.DisplayActionEnum.EDARefundPerm, AllowPermRefund, True))
        AddHandler cmdReload.Click, Sub() Choose(GDeclaration.DisplayActionEnum.EDAReloadPerm)
        buttons.Controls.Add(cmdReload)
        Controls.Add(lstPermissions)
        Controls.Add(header)
        Controls.Add(buttons)
        ' Sets the starting states before the window is shown. With nothing checked, every
        ' permission button and Reload start disabled.
        RefreshButtons()
    End Sub

    ''' <summary>The card's ids, its owner and whether the gates refuse it; or why it could not be read.</summary>
    Private Function HeaderText(ByVal CompanyCode As String) As String
        ' With a read error, only the error is shown and none of the ids.
        If m_ReadData.ErrorMessage <> "" Then Return m_ReadData.ErrorMessage
        Dim text As String = "Serial number " & m_ReadData.SerialNumber
        If m_ReadData.DataCarrierId IsNot Nothing Then text &= "   Chip " & m_ReadData.DataCarrierId.ToString()
        If m_ReadData.PersoClient IsNot Nothing Then text &= vbCrLf & "Client " & m_ReadData.PersoClient.ClientCode & "   Contract " & m_ReadData.PersoClient.ContractCode
        Dim accessControl As GAccessControl = GAccessControl.CurrentAccessControl
        ' The blocked check needs both an access control and a chip id. Each blocked row of the
        ' company whose ChipType and ChipId both match adds one "Blocked" line with its reason.
        If accessControl IsNot Nothing AndAlso m_ReadData.DataCarrierId IsNot Nothing Then
            For Each row As DataRow In accessControl.FindBlockedDataCarriers(CompanyCode).Rows
                If CInt(row("ChipType")) = m_ReadData.DataCarrierId.ChipType AndAlso CStr(row("ChipId")) = m_ReadData.DataCarrierId.Id Then text &= vbCrLf & "Blocked: " & GBasic.GBString.ConvertFromSQL(row("Reason"))
            Next
        End If
        Return text
    End Function

    Private Function ActionButton(ByVal Caption As String, ByVal Answer As GDeclaration.DisplayActionEnum, ByVal Allowed As Boolean, ByVal NeedsSelection As Boolean) As Button
        ' Allowed sets both Enabled and Visible, so an action that is not allowed is hidden, not
        ' just greyed.
        Dim button As New Button With {.Text = Caption, .AutoSize = True, .Enabled = Allowed, .Visible = Allowed}
        AddHandler button.Click, Sub() Choose(Answer)
        ' NeedsSelection hands the button to RefreshButtons.
        If NeedsSelection Then m_NeedSelection.Add(button)
        Return button
    End Function

    ''' <summary>
    ''' The actions on permissions need a checked one; reloading needs every checked permission's
    ''' ticket to be sold in the price group.
    ''' </summary>
    Private Sub RefreshButtons()
        Dim checked As List(Of PermissionView) = lstPermissions.CheckedItems.Cast(Of ListViewItem)().Select(Function(i) DirectCast(i.Tag, PermissionView)).ToList()
        For Each button As Button In m_NeedSelection
            ' This replaces the Enabled value set by ActionButton, even on buttons hidden as not
            ' allowed. Those buttons stay hidden.
            button.Enabled = checked.Count > 0
        Next
        ' m_PriceGroup is tested first, so IsSoldInPriceGroup never gets a Nothing price group.
        ' All stops at the first ticket not sold, so two checked permissions with one unsold
        ' ticket leave Reload disabled.
        cmdReload.Enabled = checked.Count > 0 AndAlso m_PriceGroup IsNot Nothing AndAlso checked.All(AddressOf IsSoldInPriceGroup)
    End Sub

    Private Function IsSoldInPriceGroup(ByVal Permission As PermissionView) As Boolean
        Dim ticket As New GData.GTicket()
        ' Looks up the permission's ticket company, code and usage within the price group's
        ' company and code. The ticket found is not kept; only whether the lookup succeeds counts.
        Return New GData.GDGlobal().GD.FindTicketWithoutKeyInPG(m_PriceGroup.CompanyCode, m_PriceGroup.Code, New GBasic.GBString(Permission.TicketCompanyCode), New GBasic.GBString(Permission.TicketCode), Permission.TicketUsage, ticket)
    End Function

    Private Sub Choose(ByVal Answer As GDeclaration.DisplayActionEnum)
        Action = Answer
        ' Cleared first so that entries from before are not kept. It is then filled again from the
        ' checked rows in list order.
        SelectedPermissions.Clear()
        For Each item As ListViewItem In lstPermissions.CheckedItems
            Dim permission As PermissionView = DirectCast(item.Tag, PermissionView)
            SelectedPermissions.Add(permission)
        Next
        ' Close ends ShowDialog in Display, which reads Action and SelectedPermissions before the
        ' window is disposed.
        Close()
    End Sub
End Class
