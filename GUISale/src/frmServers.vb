' Lists every server manager from GGlobal.ServerManagers with a status text and image, and lets
' the user reconnect the selected ones. Each row keeps its manager in Tag, which UpdateContext and
' the reconnect handler read back. RefreshItem turns a connected flag into both the image and the
' localized status in column 1. The Reconnect button is enabled only when the first selected row's
' manager is disconnected. It is re-evaluated on load, on each selection change and after a
' reconnect pass. All labels come from message group 18.
Partial Public Class frmServers

    ''' <summary>
    ''' Implicit values 0 to 6 are message indexes in group 18, so reordering changes which text is
    ''' shown.
    ''' </summary>
    Private Enum EfrmServers
        ETitle
        EcmdReconnect
        EConnected
        EDisconnected
        EReconnecting
        EColumnServer
        EColumnStatus
    End Enum

    Private Function GetMessage(ByVal code As EfrmServers) As String
        Return MMessage.FindMessage(18, code)
    End Function

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub frmServers_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadMessage()
        LoadServers()
        UpdateContext()
    End Sub
    Private Sub LoadMessage()
        Me.Text = GetMessage(EfrmServers.ETitle)
        Me.cmdReconnect.Text = GetMessage(EfrmServers.EcmdReconnect)
        Me.cmdClose.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.Close)
    End Sub
    Private Sub LoadServers()
        listViewServers.View = View.Details
        listViewServers.Columns.Add(GetMessage(EfrmServers.EColumnServer), 270, HorizontalAlignment.Left)
        listViewServers.Columns.Add(GetMessage(EfrmServers.EColumnStatus), 110, HorizontalAlignment.Left)

        For Each manager As GBasic.IServerManager In GGlobal.ServerManagers
            Dim item As New ListViewItem(manager.Name)
            item.Tag = manager
            ' Creates the status subitem so SubItems(1) exists before RefreshItem writes to it.
            item.SubItems.Add("")
            Me.listViewServers.Items.Add(item)
            RefreshItem(item, manager.IsConnected)
        Next
    End Sub
    Private Sub listViewServers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listViewServers.SelectedIndexChanged
        UpdateContext()
    End Sub
    Private Sub DisplayItemStatus(ByVal item As ListViewItem, ByVal status As String)
        item.SubItems(1).Text = status
        listViewServers.Refresh()
    End Sub

    ''' <summary>
    ''' Image positions 0 and 1 in the list view's image list, so that list must hold the connected
    ''' image first.
    ''' </summary>
    Private Enum EImageIndex
        EConnected
        EDisconnected
    End Enum

    Private Sub DisplayItemImage(ByVal item As ListViewItem, ByVal connected As Boolean)
        ' IIf evaluates both branches and returns Object, so CInt converts the chosen enum value
        ' back to an index.
        item.ImageIndex = CInt(IIf(connected, EImageIndex.EConnected, EImageIndex.EDisconnected))
    End Sub
    Private Sub RefreshItem(ByVal item As ListViewItem, ByVal connected As Boolean)
        DisplayItemImage(item, connected)
        DisplayItemStatus(item, GetStateLabel(connected))
    End Sub
    Private Function GetStateLabel(ByVal online As Boolean) As String
        If online Then
            Return GetMessage(EfrmServers.EConnected)
        Else
            Return GetMessage(EfrmServers.EDisconnected)
        End If
    End Function
    Private Sub UpdateContext()
        ' AndAlso keeps SelectedItems(0) from being read when nothing is selected. Only the first
        ' selected row decides the state.
        Me.cmdReconnect.Enabled = listViewServers.SelectedItems.Count > 0 AndAlso Not DirectCast(listViewServers.SelectedItems(0).Tag, GBasic.IServerManager).IsConnected
    End Sub

    Private Sub cmdReconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReconnect.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        For Each listViewItem As ListViewItem In listViewServers.SelectedItems
            Dim manager As GBasic.IServerManager = DirectCast(listViewItem.Tag, GBasic.IServerManager)
            ' The Refresh inside DisplayItemStatus paints the interim "Reconnecting..." text
            ' before the blocking Reconnect call.
            DisplayItemStatus(listViewItem, GetMessage(EfrmServers.EReconnecting) + "...")
            ' The Boolean returned by Reconnect is taken as the new connection state for that row.
            RefreshItem(listViewItem, manager.Reconnect())
            manager = Nothing
        Next
        Me.Cursor = System.Windows.Forms.Cursors.Default
        UpdateContext()
    End Sub

End Class
