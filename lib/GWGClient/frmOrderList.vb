Imports GBasic
Imports GGCLient

''' <summary>
''' The order list: the orders of a company waiting to be printed and those printed. A waiting
''' order can be taken into the sale or printed; printed orders can be printed again or cancelled.
''' The choice is handed to the engine (GGC.Order and Client, EditSOOrderList, ReEditSOOrderList,
''' CancelOrderList) and the window closes with OK.
''' </summary>
Friend Class frmOrderList
    Inherits Form

    ''' <summary>
    ''' The company whose orders are listed. It is built as a new GBString from the text of the
    ''' caller's value, and it is passed to FindOrders for both work tables and to the client
    ''' window.
    ''' </summary>
    Private ReadOnly m_CompanyCode As GBString
    ''' <summary>
    ''' One list holds both waiting and printed orders. Each row's Tag is read back as its GOrder by
    ''' FindOrder, SelectedOrder and CheckedOrders. The third column (SubItems index 2) is the
    ''' client text that ShowOrderClient writes again.
    ''' </summary>
    Private ReadOnly lvwOrders As ListView = NewList(True, "Order", 110, "State", 80, "Client", 220, "Date", 90, "Amount", 100)
    ''' <summary>
    ''' Holds the order code to look for. FindOrder trims it and compares it without regard to case.
    ''' </summary>
    Private ReadOnly txtFind As New TextBox With {.Width = 160}

    ''' <summary>
    ''' Each engine call in this form goes through this property, so each use reads GGWGClient.GGC
    ''' at that moment.
    ''' </summary>
    Private ReadOnly Property GGC As GGGCLient
        Get
            Return GGWGClient.GGC
        End Get
    End Property

    ''' <summary>
    ''' AllowOrder enables taking, printing, printing again and cancelling, and PrintEnabled is also
    ''' needed for the two print buttons. The Client and Close buttons are always enabled. A
    ''' WOrderCode that is not Nothing or empty is looked up once both lists are loaded.
    ''' </summary>
    Public Sub New(ByVal CompanyCode As GBString, ByVal AllowOrder As Boolean, ByVal PrintEnabled As Boolean, ByVal WOrderCode As String)
        m_CompanyCode = New GBString(GGWGClient.TextOf(CompanyCode))
        ClientSize = New Size(760, 480)
        StartPosition = FormStartPosition.CenterScreen
        MinimizeBox = False
        ShowInTaskbar = False

        Dim pnlFind As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        pnlFind.Controls.Add(New Label With {.Text = "Order", .AutoSize = True, .Anchor = AnchorStyles.Left})
        pnlFind.Controls.Add(txtFind)
        ' The Find button reads the text in the field at the moment it is clicked.
        pnlFind.Controls.Add(NewButton("Find", Sub() FindOrder(txtFind.Text)))

        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
        Dim cmdTake As Button = NewButton("Take into the sale", AddressOf TakeOrder)
        ' The list to fill is read through GGC when the button is clicked. Print takes the ticked
        ' waiting orders, and Print again takes the ticked printed ones.
        Dim cmdPrint As Button = NewButton("Print", Sub() PrintOrders(EOrderWorkTable.EOWOrder, GGC.EditSOOrderList))
        Dim cmdReprint As Button = NewButton("Print again", Sub() PrintOrders(EOrderWorkTable.EOWAffected, GGC.ReEditSOOrderList))
        Dim cmdCancelOrders As Button = NewButton("Cancel orders", AddressOf CancelOrders)
        Dim cmdClient As Button = NewButton("Client...", AddressOf ShowOrderClient)
        ' Close answers Cancel. Each action that hands something to the engine answers OK instead,
        ' so the caller can tell the two cases apart.
        Dim cmdClose As Button = NewButton("Close", Sub() DialogResult = DialogResult.Cancel)
        cmdTake.Enabled = AllowOrder
        cmdPrint.Enabled = AllowOrder AndAlso PrintEnabled
        cmdReprint.Enabled = AllowOrder AndAlso PrintEnabled
        cmdCancelOrders.Enabled = AllowOrder
        buttons.Controls.AddRange({cmdTake, cmdPrint, cmdReprint, cmdCancelOrders, cmdClient, cmdClose})
        ' Esc presses Close and gives the same Cancel answer.
        CancelButton = cmdClose

        Controls.Add(lvwOrders)
        Controls.Add(pnlFind)
        Controls.Add(buttons)
        ' Waiting orders are loaded first, so they come first in the list. If one load fails, its
        ' error is shown and the other load still runs.
        LoadOrders(EOrderWorkTable.EOWOrder, "Waiting")
        LoadOrders(EOrderWorkTable.EOWAffected, "Printed")
        ' If turns a Nothing code into an empty field. The search runs after both loads because
        ' FindOrder only looks at rows already in the list.
        txtFind.Text = If(WOrderCode, "")
        If txtFind.Text <> "" Then FindOrder(txtFind.Text)
    End Sub

    ''' <summary>
    ''' Adds one row for each order of the work table, with State as the text of the State column.
    ''' Nothing from FindOrders is a failure reported through GGC.Error, while an empty collection
    ''' simply adds no rows.
    ''' </summary>
    Private Sub LoadOrders(ByVal WorkTable As EOrderWorkTable, ByVal State As String)
        Dim orders As GCollectionGOrder = GGC.FindOrders(m_CompanyCode, WorkTable)
        If orders Is Nothing Then
            GUI.GErrorMessage.Display(GGC.Error, False, Text)
            Return
        End If
        For Each order As GOrder In orders
            lvwOrders.Items.Add(NewRow(order, order.Code.Value, State, ClientText(order.CompanyCode, order.Client_Code), DayText(order.OrderDate), AmountText(order.TotalAmount.Value)))
        Next
    End Sub

    ''' <summary>Selects the order of a code and shows it.</summary>
    Private Sub FindOrder(ByVal Code As String)
        ' Rows are scanned in list order and the scan stops at the first matching code, so with
        ' duplicate codes a waiting order wins over a printed one. If nothing matches, the
        ' selection is left as it was. For example, " ab12 " finds the order AB12.
        For Each row As ListViewItem In lvwOrders.Items
            If String.Equals(CType(row.Tag, GOrder).Code.Value, Code.Trim(), StringComparison.OrdinalIgnoreCase) Then
                row.Selected = True
                row.EnsureVisible()
                ' The list takes the focus so that the selected row shows as the current one.
                lvwOrders.Focus()
                Return
            End If
        Next
    End Sub

    Private ReadOnly Property SelectedOrder As GOrder
        Get
            ' Nothing when no row is selected. When several rows are selected, the first entry of
            ' SelectedItems is used.
            Return If(lvwOrders.SelectedItems.Count = 0, Nothing, CType(lvwOrders.SelectedItems(0).Tag, GOrder))
        End Get
    End Property

    ''' <summary>The orders ticked in a work table.</summary>
    Private Function CheckedOrders(ByVal WorkTable As EOrderWorkTable) As List(Of GOrder)
        ' Ticked rows of both states are filtered by the order's WorkTable. For example, two
        ' ticked waiting orders and one ticked printed order give two orders for EOWOrder and one
        ' for EOWAffected.
        Return lvwOrders.CheckedItems.Cast(Of ListViewItem)().Select(Function(row) CType(row.Tag, GOrder)).Where(Function(order) order.WorkTable = WorkTable).ToList()
    End Function

    ''' <summary>Takes the waiting order selected into the sale, with its client.</summary>
    Private Sub TakeOrder()
        Dim order As GOrder = SelectedOrder
        ' Only a waiting order (EOWOrder) can be taken. A selected printed order gets the same
        ' message as no selection at all.
        If order Is Nothing OrElse order.WorkTable <> EOrderWorkTable.EOWOrder Then
            MsgBox("Select a waiting order.", MsgBoxStyle.Exclamation, Text)
            Return
        End If
        Dim client As GClient = Nothing
        ' The client is looked up before anything is set. On failure, GGC.Client and GGC.Order
        ' keep their old values and the form stays open.
        If Not GGC.FindClient(order.CompanyCode, order.Client_Code, client) Then
            GUI.GErrorMessage.Display(GGC.Error, False, Text)
            Return
        End If
        ' Both Client and Order are set before OK is answered, so the caller finds them when
        ' ShowDialog returns.
        GGC.Client = client
        GGC.Order = order
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>Hands the lines of the orders ticked in a work table to a list of lines to print, order after order.</summary>
    Private Sub PrintOrders(ByVal WorkTable As EOrderWorkTable, ByVal Lines As GCollectionGSOOrder)
        Dim orders As List(Of GOrder) = CheckedOrders(WorkTable)
        ' If nothing is ticked in this work table, the form stays open with a message that fits
        ' the button pressed.
        If orders.Count = 0 Then
            MsgBox(If(WorkTable = EOrderWorkTable.EOWOrder, "Tick the waiting orders to print.", "Tick the printed orders to print again."), MsgBoxStyle.Exclamation, Text)
            Return
        End If
        ' Lines are added order after order, in the order of the ticked rows. For each order,
        ' FindFirstSOOrder starts and FindNextSOOrder continues until it returns False. An order
        ' without lines adds nothing.
        For Each order As GOrder In orders
            Dim line As GSOOrder = Nothing
            Dim found As Boolean = order.FindFirstSOOrder(line)
            Do While found
                Lines.Add(line)
                found = order.FindNextSOOrder(line)
            Loop
        Next
        ' OK is answered whenever at least one order was ticked, even if no line was found.
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>Hands the printed orders ticked to the list of orders to cancel, once confirmed.</summary>
    Private Sub CancelOrders()
        ' Only printed orders (EOWAffected) can be cancelled, so ticked waiting orders are left
        ' out.
        Dim orders As List(Of GOrder) = CheckedOrders(EOrderWorkTable.EOWAffected)
        If orders.Count = 0 Then
            MsgBox("Tick the printed orders to cancel.", MsgBoxStyle.Exclamation, Text)
            Return
        End If
        ' The count covers printed orders only. For example, three ticked rows with one waiting
        ' order ask "Cancel 2 order(s)?". Any answer other than Yes leaves the form open and
        ' CancelOrderList untouched.
        If MsgBox("Cancel " & orders.Count & " order(s)?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Text) <> MsgBoxResult.Yes Then Return
        For Each order As GOrder In orders
            GGC.CancelOrderList.Add(order, order.Code.Value)
        Next
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>Opens the client form of the order selected, with the rights GGC.AllowUpd ... AllowClone; it chooses nothing.</summary>
    Private Sub ShowOrderClient()
        Dim order As GOrder = SelectedOrder
        ' With no selected order, the button does nothing.
        If order Is Nothing Then Return
        ' The rights are read from GGC each time the window opens. The call mode and the two False
        ' flags are passed as they stand.
        Using window As New frmClient(m_CompanyCode, ECallMode.ECMFromMainMenu, New frmClient.Rights(GGC.AllowUpd, GGC.AllowUpdLoyalty, GGC.AllowBlock, GGC.AllowDelete, GGC.AllowClone, GGC.AllowCreate), False, False)
            window.Text = "Client of order " & order.Code.Value
            ' If the client cannot be opened, its error is shown and the row keeps its text.
            If Not window.OpenClient(order.Client_Code.Value, "") Then
                GUI.GErrorMessage.Display(GGC.Error, False, Text)
                Return
            End If
            window.ShowDialog(Me)
        End Using
        ' After the client window closes, the Client column is filled again from the order's
        ' client. This shows any change without reloading the list. DialogResult is not set here,
        ' so this form stays open.
        lvwOrders.SelectedItems(0).SubItems(2).Text = ClientText(order.CompanyCode, order.Client_Code)
    End Sub
End Class
