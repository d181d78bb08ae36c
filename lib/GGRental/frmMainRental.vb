Imports GBasic

''' <summary>
''' The rental window. Rent: the cashier finds the client, then adds each article (its code, the
''' ticket it is priced with, which a key of the keyboard can choose, the package price group and
''' the days planned), and may take a guarantee; the articles are written on a new badge. Return:
''' the client's badge is read (or its number typed) and its articles listed, each given back
''' (the default), kept out, or exchanged for another article; Return without badge lists the
''' client's articles out, found by his code. The client's articles given back earlier and not
''' paid are listed too, paid when Pay now is ticked. OK leaves the choices in the engine.
''' </summary>
Friend Class frmMainRental
    Inherits Form

    ''' <summary>
    ''' Three callbacks from the caller. The first two return the SQL that lists price groups, and
    ''' LoadPriceGroups reads tCode and CodeLabel from its rows. The third maps a key and a modifier
    ''' mask to a ticket code for frmMainRental_KeyDown.
    ''' </summary>
    Private ReadOnly m_StandardReqPriceGroup As DStandardReqPriceGroup
    Private ReadOnly m_PriceGroupOfContractCustomer As DPriceGroupOfContractCustomer
    Private ReadOnly m_FindTicketShortcutKey As DFindTicketShortcutKey
    ''' <summary>
    ''' Stays Nothing until FindClient or LoadBadge finds a client. cmdAdd_Click and cmdOK_Click
    ''' refuse to go on without it, and LoadToPay and the Return without badge listing do nothing
    ''' until it is set.
    ''' </summary>
    Private m_Client As GGCLient.GClient
    ''' <summary>The rentals listed: new ones, or those of the badge or client and their choices.</summary>
    Private ReadOnly m_Rentals As New List(Of GRental)
    ''' <summary>The client's rentals given back earlier and not paid.</summary>
    Private ReadOnly m_ToPay As New List(Of GRental)

    ''' <summary>
    ''' The three buttons sit in one FlowLayoutPanel, so only one of them is checked at a time. Rent
    ''' is checked at the start, and CurrentFunction is derived from which one is checked.
    ''' </summary>
    Private ReadOnly optSale As New RadioButton With {.Text = "&Rent", .AutoSize = True, .Checked = True}
    Private ReadOnly optReturn As New RadioButton With {.Text = "Re&turn", .AutoSize = True}
    Private ReadOnly optReturnPI As New RadioButton With {.Text = "Return &without badge", .AutoSize = True}
    Private ReadOnly txtClient As New TextBox With {.Width = 120}
    Private ReadOnly cmdFindClient As New Button With {.Text = "&Find", .AutoSize = True}
    Private ReadOnly cmdSearchClient As New Button With {.Text = "&Search...", .AutoSize = True}
    Private ReadOnly lblClient As New Label With {.AutoSize = True}
    Private ReadOnly lblBadge As New Label With {.Text = "Badge", .AutoSize = True, .Anchor = AnchorStyles.Left}
    Private ReadOnly txtBadge As New TextBox With {.Width = 160}
    Private ReadOnly cmdReadBadge As New Button With {.Text = "Read &badge", .AutoSize = True}
    ''' <summary>
    ''' MultiSelect is off and each row's Tag holds its GRental, so SelectedRental can read the
    ''' first selected item to get the rental behind the row.
    ''' </summary>
    Private ReadOnly lvwRentals As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .HideSelection = False, .MultiSelect = False}
    ''' <summary>
    ''' Only one of pnlSale and pnlReturn is visible at a time. Function_Changed shows pnlSale in
    ''' Rent and pnlReturn in both return functions.
    ''' </summary>
    Private ReadOnly pnlSale As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
    Private ReadOnly txtArticle As New TextBox With {.Width = 110}
    Private ReadOnly txtTicket As New TextBox With {.Width = 90}
    Private ReadOnly cboPriceGroup As New ComboBox With {.Width = 200, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly txtDays As New TextBox With {.Width = 40}
    Private ReadOnly cmdAdd As New Button With {.Text = "&Add", .AutoSize = True}
    Private ReadOnly cmdRemove As New Button With {.Text = "Re&move", .AutoSize = True}
    Private ReadOnly cboGuaranteeType As New ComboBox With {.Width = 160, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly txtGuaranteeAmount As New TextBox With {.Width = 70}
    Private ReadOnly pnlReturn As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
    Private ReadOnly cmdGiveBack As New Button With {.Text = "&Give back / keep", .AutoSize = True}
    Private ReadOnly cmdExchange As New Button With {.Text = "E&xchange...", .AutoSize = True}
    ''' <summary>
    ''' Pay now starts ticked. Toggling it only refreshes the due label. At OK it sets
    ''' returnWithPayment and decides whether the unpaid earlier returns are handed to the engine.
    ''' </summary>
    Private ReadOnly chkPayNow As New CheckBox With {.Text = "&Pay now", .AutoSize = True, .Checked = True}
    Private ReadOnly lblDue As New Label With {.AutoSize = True}
    Private ReadOnly cmdOK As New Button With {.AutoSize = True}
    Private ReadOnly cmdCancel As New Button With {.AutoSize = True}

    ''' <summary>
    ''' Each read constructs a new GRentGlobal and returns its GRent, as GD and GGC do below.
    ''' cmdOK_Click reads it once into a local so that all of its writes go through one reference.
    ''' </summary>
    Private Shared ReadOnly Property GRent() As GGRent
        Get
            Return New GRentGlobal().GRent
        End Get
    End Property

    Private Shared ReadOnly Property GD() As GData.GGData
        Get
            Return New GData.GDGlobal().GD
        End Get
    End Property

    Private Shared ReadOnly Property GGC() As GGCLient.GGGCLient
        Get
            Return New GGCLient.GGCGlobal().GGC
        End Get
    End Property

    ''' <summary>A price group or payment type offered in a list: its code, shown with its label.</summary>
    Private Class GCodeItem
        Public Code As String
        Public Label As String

        ''' <summary>
        ''' The combo boxes and the AskItems list display the label, while Code stays on the item
        ''' for the code that reads the selection.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Label
        End Function
    End Class

    ''' <summary>
    ''' Builds the whole layout in code and wires the handlers. It then loads the guarantee types
    ''' and the price groups, either for the client already set or for the company. The final
    ''' Function_Changed call sets the panels and the lists.
    ''' </summary>
    Public Sub New(ByVal StandardReqPriceGroup As DStandardReqPriceGroup, ByVal PriceGroupOfContractCustomer As DPriceGroupOfContractCustomer, ByVal FindTicketShortcutKey As DFindTicketShortcutKey)
        m_StandardReqPriceGroup = StandardReqPriceGroup
        m_PriceGroupOfContractCustomer = PriceGroupOfContractCustomer
        m_FindTicketShortcutKey = FindTicketShortcutKey
        Dim translator As GUI.GTranslator = New GUI.GUIGlobal().GU.Translator
        cmdOK.Text = translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDGlobalOK)
        cmdCancel.Text = translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDGlobalCancel)
        Text = "Rental"

        ' Two columns: the captions go in column 0 and the controls in column 1, on rows for
        ' function, client and badge.
        Dim top As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 2}
        Dim functions As New FlowLayoutPanel With {.AutoSize = True}
        functions.Controls.AddRange({optSale, optReturn, optReturnPI})
        Dim client As New FlowLayoutPanel With {.AutoSize = True}
        client.Controls.AddRange({txtClient, cmdFindClient, cmdSearchClient, lblClient})
        Dim badge As New FlowLayoutPanel With {.AutoSize = True}
        badge.Controls.AddRange({txtBadge, cmdReadBadge})
        top.Controls.Add(New Label With {.Text = "Function", .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, 0)
        top.Controls.Add(functions, 1, 0)
        top.Controls.Add(New Label With {.Text = "Client", .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, 1)
        top.Controls.Add(client, 1, 1)
        top.Controls.Add(lblBadge, 0, 2)
        top.Controls.Add(badge, 1, 2)

        ' The nine columns must stay in the same order as the array of texts built for each row in
        ' ShowRentals.
        For Each column As String In {"Article", "Ticket", "Price group", "Start", "Planned end", "Estimate", "Returned", "Real price", "Choice"}
            lvwRentals.Columns.Add(column, 95)
        Next
        pnlSale.Controls.AddRange({New Label With {.Text = "Article", .AutoSize = True}, txtArticle, New Label With {.Text = "Ticket", .AutoSize = True}, txtTicket,
                                   New Label With {.Text = "Price group", .AutoSize = True}, cboPriceGroup, New Label With {.Text = "Days", .AutoSize = True}, txtDays, cmdAdd, cmdRemove,
                                   New Label With {.Text = "Guarantee", .AutoSize = True}, cboGuaranteeType, txtGuaranteeAmount})
        ' The flow break after Remove puts the guarantee type and amount on a second line of the
        ' sale panel.
        pnlSale.SetFlowBreak(cmdRemove, True)
        pnlReturn.Controls.AddRange({cmdGiveBack, cmdExchange})
        Dim bottom As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
        ' With RightToLeft, the first control added ends up rightmost: Cancel, then OK, then the
        ' due label, then Pay now.
        bottom.Controls.AddRange({cmdCancel, cmdOK, lblDue, chkPayNow})

        ' The Fill list is added first. WinForms lays out docked controls from the last one added
        ' back to the first, so the list gets the space left by the top and bottom panels.
        Controls.Add(lvwRentals)
        Controls.Add(top)
        Controls.Add(pnlSale)
        Controls.Add(pnlReturn)
        Controls.Add(bottom)
        ClientSize = New Size(900, 520)
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        ' KeyPreview lets the form's KeyDown see ticket shortcut keys while a text box has the
        ' focus.
        KeyPreview = True
        ' Escape presses cmdCancel, whose handler closes the form without touching the engine.
        CancelButton = cmdCancel

        ' All three buttons share one handler. It runs twice per switch, once for the button
        ' losing its check and once for the one gaining it.
        AddHandler optSale.CheckedChanged, AddressOf Function_Changed
        AddHandler optReturn.CheckedChanged, AddressOf Function_Changed
        AddHandler optReturnPI.CheckedChanged, AddressOf Function_Changed
        AddHandler cmdFindClient.Click, Sub() FindClient(txtClient.Text.Trim())
        ' Enter in the client box does the same as Find, with the typed code trimmed.
        AddHandler txtClient.KeyDown, Sub(sender, e) If e.KeyCode = Keys.Enter Then FindClient(txtClient.Text.Trim())
        AddHandler cmdSearchClient.Click, AddressOf cmdSearchClient_Click
        AddHandler cmdReadBadge.Click, AddressOf cmdReadBadge_Click
        ' A badge number typed by hand and confirmed with Enter is searched without using the
        ' reader.
        AddHandler txtBadge.KeyDown, Sub(sender, e) If e.KeyCode = Keys.Enter Then LoadBadge(txtBadge.Text.Trim())
        AddHandler cmdAdd.Click, AddressOf cmdAdd_Click
        AddHandler cmdRemove.Click, AddressOf cmdRemove_Click
        AddHandler cmdGiveBack.Click, AddressOf cmdGiveBack_Click
        AddHandler cmdExchange.Click, AddressOf cmdExchange_Click
        AddHandler chkPayNow.CheckedChanged, Sub() ShowDue()
        AddHandler cmdOK.Click, AddressOf cmdOK_Click
        AddHandler cmdCancel.Click, Sub() Close()
        AddHandler KeyDown, AddressOf frmMainRental_KeyDown

        ' The guarantee types don't depend on the client, so they are loaded once. The price
        ' groups are loaded here only when no client is found, because SetClient loads them
        ' otherwise.
        LoadGuaranteeTypes()
        ' A rental in progress in the sale opens on its client.
        If GRent.Location AndAlso GGC.Client IsNot Nothing Then
            txtClient.Text = GGC.Client.Code.Value
            FindClient(GGC.Client.Code.Value)
        Else
            LoadPriceGroups()
        End If
        ' Passing Nothing as the sender skips the checked test, so this first run always sets the
        ' panels and fills the lists.
        Function_Changed(Nothing, EventArgs.Empty)
    End Sub

    Private ReadOnly Property CurrentFunction As ERentalFunction
        Get
            If optReturn.Checked Then Return ERentalFunction.EReturn
            If optReturnPI.Checked Then Return ERentalFunction.EReturnPI
            Return ERentalFunction.ESale
        End Get
    End Property

    Private Sub ShowError(ByVal [Error] As GError)
        GUI.GErrorMessage.Display([Error], False, Text, "", Me)
    End Sub

    ''' <summary>A new function starts from an empty list.</summary>
    Private Sub Function_Changed(ByVal sender As Object, ByVal e As EventArgs)
        ' The event for the button that lost its check is ignored, so the lists are rebuilt once
        ' per switch. Direct calls pass Nothing and always go through.
        If sender IsNot Nothing AndAlso Not DirectCast(sender, RadioButton).Checked Then Return
        pnlSale.Visible = CurrentFunction = ERentalFunction.ESale
        pnlReturn.Visible = Not pnlSale.Visible
        lblBadge.Visible = CurrentFunction = ERentalFunction.EReturn
        ' The badge box's parent is the panel that also holds Read badge, so both are hidden
        ' outside Return.
        txtBadge.Parent.Visible = lblBadge.Visible
        ' Every switch drops the listed rentals, including new ones not saved and exchanges not
        ' saved.
        m_Rentals.Clear()
        txtBadge.Text = ""
        ' Return without badge lists the client's articles still out (ERSBadge) by client code.
        ' Return waits for a badge to be read, and Rent starts empty.
        If CurrentFunction = ERentalFunction.EReturnPI AndAlso m_Client IsNot Nothing Then
            LoadRentals(GRent.FindRentals("MainRental", "CompanyCode = @p0 AND ClientCode = @p1 AND State = @p2", GRent.CompanyCode.Value, m_Client.Code.Value, CInt(ERentState.ERSBadge)))
        End If
        LoadToPay()
        ShowRentals()
    End Sub

    Private Sub FindClient(ByVal Code As String)
        Dim client As New GGCLient.GClient()
        ' An empty code does nothing. On a failed lookup the error is shown and m_Client keeps its
        ' previous client.
        If Code = "" Then Return
        If Not GGC.FindClient(GRent.CompanyCode, New GBString(Code), client) Then
            ShowError(GGC.Error)
            Return
        End If
        SetClient(client)
        ' In Return without badge the listing depends on the client, so it is rebuilt for the new
        ' one. The other functions keep their list.
        If CurrentFunction = ERentalFunction.EReturnPI Then Function_Changed(Nothing, EventArgs.Empty)
    End Sub

    Private Sub SetClient(ByVal Client As GGCLient.GClient)
        m_Client = Client
        txtClient.Text = Client.Code.Value
        lblClient.Text = Client.Name.Value & " " & Client.SurName.Value
        ' A new client may have a contract customer with its own price groups, and its unpaid
        ' returns differ too, so both are reloaded.
        LoadPriceGroups()
        LoadToPay()
        ShowRentals()
    End Sub

    Private Sub cmdSearchClient_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The typed text is passed to the search as it stands. A Nothing result means the search
        ' failed and its error is shown.
        Dim clients As GGenericCollection(Of GGCLient.GClient) = GGC.FindClients(GRent.CompanyCode, txtClient.Text.Trim(), False)
        If clients Is Nothing Then
            ShowError(GGC.Error)
            Return
        End If
        Dim items As List(Of GCodeItem) = clients.Select(Function(c) New GCodeItem With {.Code = c.Code.Value, .Label = c.Code.Value & " " & c.Name.Value & " " & c.SurName.Value}).ToList()
        Dim chosen() As Object = New GUI.GUIGlobal().GU.AskItems(items, Nothing, Text, "Client", SelectionMode.One, False, True, Nothing)
        ' Nothing chosen leaves an empty array. A choice is looked up again by code through
        ' FindClient, which also sets the client.
        If chosen.Length > 0 Then FindClient(DirectCast(chosen(0), GCodeItem).Code)
    End Sub

    ''' <summary>
    ''' The price groups offered: those of the client's contract customer when it has some, the
    ''' company's otherwise; the engine's default one is chosen first.
    ''' </summary>
    Private Sub LoadPriceGroups()
        Dim sql As String = ""
        ' The contract customer's price groups are used only when the client has a contract
        ' customer code, it is found, and the callback returns SQL. Any other case falls back to
        ' the company's standard price groups.
        If m_Client IsNot Nothing AndAlso m_Client.ContractCustomer_Code.Value <> "" Then
            Dim contractCustomer As New GData.GContractCustomer()
            If GD.FindContractCustomer(GRent.CompanyCode, m_Client.ContractCustomer_Code, contractCustomer) Then sql = m_PriceGroupOfContractCustomer(contractCustomer)
        End If
        If sql = "" Then sql = m_StandardReqPriceGroup(GRent.CompanyCode)
        ' The list is cleared before the query, so a failed query leaves it empty.
        cboPriceGroup.Items.Clear()
        Dim rows As GMDBResultSet = Nothing
        Dim count As Integer
        If Not GD.ExecuteQueryWithResult(sql, rows, count) Then
            ShowError(GD.Error)
            Return
        End If
        Do Until rows.EOF
            Dim item As New GCodeItem With {.Code = GBString.ConvertFromSQL(rows.rdoColumns("tCode")), .Label = GBString.ConvertFromSQL(rows.rdoColumns("CodeLabel"))}
            cboPriceGroup.Items.Add(item)
            ' The engine's default price group is selected when it is met. If it is not among the
            ' rows, the first group is chosen instead, when there is one.
            If item.Code = GRent.defautlPriceGroup.Value Then cboPriceGroup.SelectedItem = item
            rows.MoveNext()
        Loop
        If cboPriceGroup.SelectedIndex < 0 AndAlso cboPriceGroup.Items.Count > 0 Then cboPriceGroup.SelectedIndex = 0
    End Sub

    ''' <summary>The company's payment types, for the guarantee; the first choice is none.</summary>
    Private Sub LoadGuaranteeTypes()
        ' The empty first item stands for no guarantee. cmdOK_Click builds a guarantee only when
        ' the chosen code is not empty.
        cboGuaranteeType.Items.Add(New GCodeItem With {.Code = "", .Label = ""})
        cboGuaranteeType.SelectedIndex = 0
        Dim rows As DataTable = Nothing
        Using db As New GMDB()
            ' On a failed connection or query the method returns silently, and the Using block
            ' disposes the connection. The empty choice is then the only one offered.
            If Not db.Init(GD.DSN) OrElse Not db.ExecuteQueryWithResultNoNbr("SELECT Code, Label FROM PaymentType WHERE CompanyCode = @p0 ORDER BY DisplayOrder, Code", rows, GRent.CompanyCode.Value) Then Return
        End Using
        For Each row As DataRow In rows.Rows
            cboGuaranteeType.Items.Add(New GCodeItem With {.Code = GBString.ConvertFromSQL(row("Code")), .Label = GBString.ConvertFromSQL(row("Label"))})
        Next
    End Sub

    ''' <summary>A key of the keyboard that stands for a ticket chooses it for the next article.</summary>
    Private Sub frmMainRental_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' Shortcut keys choose tickets only in Rent.
        If CurrentFunction <> ERentalFunction.ESale Then Return
        ' Only F1 to F24, or keys held with Ctrl or Alt, are looked up, so plain typing in the
        ' text boxes is left alone.
        If Not ((e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F24) OrElse e.Control OrElse e.Alt) Then Return
        ' The modifier mask adds Shift 1, Ctrl 2 and Alt 4. For example, Ctrl+Shift+F3 gives 3
        ' with the key code of F3.
        Dim shift As Short = CShort(If(e.Shift, 1, 0) + If(e.Control, 2, 0) + If(e.Alt, 4, 0))
        Dim ticketCode As String = ""
        ' A key with no ticket bound to it returns here and is passed on to the focused control as
        ' usual.
        If Not m_FindTicketShortcutKey(CShort(e.KeyCode), shift, ticketCode) Then Return
        Dim ticket As New GTicketCodeUsage("", ticketCode)
        txtTicket.Text = ticket.Code
        ' A usage above 0 fills the days only when none were typed, so days entered by hand are
        ' kept.
        If ticket.Usage > 0 AndAlso txtDays.Text.Trim() = "" Then txtDays.Text = CStr(ticket.Usage)
        ' Marking the key handled and suppressing it keeps it from reaching the focused text box.
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    ''' <summary>Adds a new rental of the client, priced for the days planned from today.</summary>
    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim days As Integer
        Dim ticket As New GTicketCodeUsage("", txtTicket.Text.Trim())
        If m_Client Is Nothing Then
            MsgBox("Find the client first.", MsgBoxStyle.Exclamation, Text)
        ElseIf txtArticle.Text.Trim() = "" OrElse m_Rentals.Any(Function(r) r.articleCode.Value = txtArticle.Text.Trim()) Then
            MsgBox("Type the code of an article not rented yet.", MsgBoxStyle.Exclamation, Text)
        ElseIf ticket.Code = "" OrElse cboPriceGroup.SelectedItem Is Nothing Then
            MsgBox("Choose the ticket and the price group.", MsgBoxStyle.Exclamation, Text)
        ElseIf Not Integer.TryParse(txtDays.Text.Trim(), days) OrElse days < 1 Then
            MsgBox("Type the number of days.", MsgBoxStyle.Exclamation, Text)
        Else
            Dim rental As New GRental()
            rental.CompanyCode.Value = GRent.CompanyCode.Value
            rental.ClientCode.Value = m_Client.Code.Value
            rental.articleCode.Value = txtArticle.Text.Trim()
            rental.TicketCode.Value = ticket.Code
            rental.PackagePriceGroup.Value = DirectCast(cboPriceGroup.SelectedItem, GCodeItem).Code
            rental.startDate.Value = Now
            ' The planned end is the last second of the last planned day. Three days from day D
            ' give D+2 at 23:59:59, and FindPrice counts D to D+2 inclusive, which is 3 days.
            rental.EstimateEndDate.Value = Today.AddDays(days).AddSeconds(-1)
            rental.State = ERentState.ERSBadge
            ' CalculateEstimate sets the estimate, the ticket's minimum unit and its label. On
            ' failure its error is in GRent.Error and the rental is not listed.
            If Not rental.CalculateEstimate() Then
                ShowError(GRent.Error)
                Return
            End If
            ' Nothing is saved here. The new rental only joins the list handed to the engine at
            ' OK.
            m_Rentals.Add(rental)
            txtArticle.Text = ""
            ShowRentals()
            txtArticle.Focus()
        End If
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim rental As GRental = SelectedRental()
        ' The Contains test keeps rows from the unpaid list out of m_Rentals changes.
        If rental Is Nothing OrElse Not m_Rentals.Contains(rental) Then Return
        m_Rentals.Remove(rental)
        ShowRentals()
    End Sub

    ''' <summary>Reads the badge in the reader and lists its articles.</summary>
    Private Sub cmdReadBadge_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim serialNumber As String = ""
        ' The wait cursor is restored before any error message is shown.
        Cursor = Cursors.WaitCursor
        Dim read As Boolean = GRent.ReadBadge(serialNumber)
        Cursor = Cursors.Default
        If Not read Then
            ShowError(GRent.Error)
            Return
        End If
        txtBadge.Text = serialNumber
        ' The serial number the reader returns is used as the badge number searched.
        LoadBadge(serialNumber)
    End Sub

    ''' <summary>Lists the articles out on a badge, and finds their client.</summary>
    Private Sub LoadBadge(ByVal BadgeNumber As String)
        If BadgeNumber = "" Then Return
        ' Only rentals still out on the badge (ERSBadge) are listed.
        Dim rentals As GCollectionGRental = GRent.FindRentals("MainRental", "CompanyCode = @p0 AND BadgeNumber = @p1 AND State = @p2", GRent.CompanyCode.Value, BadgeNumber, CInt(ERentState.ERSBadge))
        If rentals Is Nothing Then
            ShowError(GRent.Error)
            Return
        End If
        If rentals.Count = 0 Then
            MsgBox("No article is out on the badge " & BadgeNumber & ".", MsgBoxStyle.Exclamation, Text)
            Return
        End If
        Dim client As New GGCLient.GClient()
        ' The client is taken from the first rental of the collection, which is numbered from 1.
        If Not GGC.FindClient(GRent.CompanyCode, rentals.Item(1).ClientCode, client) Then
            ShowError(GGC.Error)
            Return
        End If
        ' The list is cleared only once the client is found, so a failed lookup leaves the
        ' previous list in place.
        m_Rentals.Clear()
        SetClient(client)
        LoadRentals(rentals)
        ShowRentals()
    End Sub

    Private Sub LoadRentals(ByVal Rentals As GCollectionGRental)
        ' A Nothing collection means the search failed. The error is shown and the list is left
        ' unchanged.
        If Rentals Is Nothing Then
            ShowError(GRent.Error)
            Return
        End If
        m_Rentals.AddRange(Rentals)
    End Sub

    ''' <summary>The client's articles given back (or exchanged) earlier and not paid.</summary>
    Private Sub LoadToPay()
        ' Cleared first, so in Rent or without a client the unpaid list stays empty.
        m_ToPay.Clear()
        If m_Client Is Nothing OrElse CurrentFunction = ERentalFunction.ESale Then Return
        ' Unpaid rentals that are no longer out: given back or exchanged earlier with RealPayed
        ' still false.
        Dim rentals As GCollectionGRental = GRent.FindRentals("MainRental", "CompanyCode = @p0 AND ClientCode = @p1 AND RealPayed = @p2 AND State <> @p3",
                                                              GRent.CompanyCode.Value, m_Client.Code.Value, False, CInt(ERentState.ERSBadge))
        ' A failed search here leaves the unpaid list empty without any message.
        If rentals IsNot Nothing Then m_ToPay.AddRange(rentals)
    End Sub

    Private Function SelectedRental() As GRental
        If lvwRentals.SelectedItems.Count = 0 Then Return Nothing
        Return DirectCast(lvwRentals.SelectedItems(0).Tag, GRental)
    End Function

    ''' <summary>An article of the badge is given back, or kept out.</summary>
    Private Sub cmdGiveBack_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim rental As GRental = SelectedRental()
        If rental Is Nothing OrElse Not m_Rentals.Contains(rental) Then Return
        ' Cycles the choice of one badge article. Out (given back at OK) and kept swap, and an
        ' exchange is undone. Other states are left unchanged.
        Select Case rental.State
            Case ERentState.ERSBadge
                rental.State = ERentState.ERSKept
            Case ERentState.ERSKept
                rental.State = ERentState.ERSBadge
            Case ERentState.ERSExchanged
                rental.CancelExchange()
        End Select
        ShowRentals()
    End Sub

    ''' <summary>An article of the badge is exchanged for another, whose rental goes on.</summary>
    Private Sub cmdExchange_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim rental As GRental = SelectedRental()
        Dim newArticle As String = ""
        If rental Is Nothing OrElse Not m_Rentals.Contains(rental) Then Return
        ' InputValue returns False when the box is cancelled, and nothing changes.
        If Not New GUI.GInputBox().InputValue(Text, "New article for " & rental.articleCode.Value, newArticle, "") Then Return
        newArticle = newArticle.Trim()
        ' An empty code, or the article's own code, is ignored.
        If newArticle = "" OrElse newArticle = rental.articleCode.Value Then Return
        ' A second exchange first undoes the pending one, so that Exchange starts again from the
        ' rental as it was out on the badge.
        If rental.State = ERentState.ERSExchanged Then rental.CancelExchange()
        rental.Exchange(newArticle)
        ShowRentals()
    End Sub

    ''' <summary>The real price of an article given back now, for the list: Nothing when it can't be calculated.</summary>
    Private Function PriceNow(ByVal Rental As GRental) As Double?
        ' FindPrice counts the days from the start to today inclusive. Its failure is only turned
        ' into Nothing here, which ShowRentals shows as "?" and ShowDue skips.
        Dim price As New GBDouble()
        Dim ticket As GData.GTicket = Nothing
        If Not Rental.FindPrice(New GBDate(Now), price, ticket) Then Return Nothing
        Return price.Value
    End Function

    Private Function ChoiceLabel(ByVal Rental As GRental) As String
        ' Rows from the unpaid list read To pay whatever their state, so this test comes before
        ' the state.
        If m_ToPay.Contains(Rental) Then Return "To pay"
        Select Case Rental.State
            Case ERentState.ERSKept : Return "Kept"
            ' The label shows an empty article when Replacement is Nothing.
            Case ERentState.ERSExchanged : Return "Exchanged for " & If(Rental.Replacement Is Nothing, "", Rental.Replacement.articleCode.Value)
            ' An article still out is the default choice: New in Rent, Given back in the return
            ' functions.
            Case Else : Return If(CurrentFunction = ERentalFunction.ESale, "New", "Given back")
        End Select
    End Function

    Private Sub ShowRentals()
        Dim currency As GData.GCurrency = GD.MainCurrency
        lvwRentals.Items.Clear()
        ' The badge or new rentals come first, then the unpaid ones. Each row's Tag points back to
        ' its rental.
        For Each rental As GRental In m_Rentals.Concat(m_ToPay)
            Dim real As String = ""
            Dim returned As String = rental.RealEndDate.DateFormatString
            ' A calculated rental (exchanged, or given back earlier) shows its stored real price.
            ' An article out in a return function shows the price as if given back today, with
            ' today as its return date. A kept article shows neither.
            If rental.Calculate.Value Then
                real = currency.FormatCurr(rental.realPrice.Value)
            ElseIf CurrentFunction <> ERentalFunction.ESale AndAlso rental.State = ERentState.ERSBadge Then
                Dim price As Double? = PriceNow(rental)
                real = If(price.HasValue, currency.FormatCurr(price.Value), "?")
                returned = Today.ToShortDateString()
            End If
            Dim item As New ListViewItem({rental.articleCode.Value, rental.TicketLabel.Value, rental.PackagePriceGroup.Value, rental.startDate.DateFormatString,
                                          rental.EstimateEndDate.DateFormatString, currency.FormatCurr(rental.EstimatePrice.Value), returned, real, ChoiceLabel(rental)})
            item.Tag = rental
            lvwRentals.Items.Add(item)
        Next
        ' The due label is refreshed after each rebuild of the list.
        ShowDue()
    End Sub

    ''' <summary>What is paid now: the estimates of the new rentals, or what the articles given back cost beyond what was paid.</summary>
    Private Sub ShowDue()
        Dim due As Double = 0
        If CurrentFunction = ERentalFunction.ESale Then
            ' In Rent, what is due is the sum of the estimates of the new rentals.
            due = m_Rentals.Sum(Function(r) r.EstimatePrice.Value)
        Else
            ' Only articles to be given back count, at today's price less the estimate if it was
            ' paid. An estimate of 30 paid and a price of 40 add 10; unpaid, they add 40. Kept and
            ' exchanged articles add nothing, nor does one whose price can't be found.
            For Each rental As GRental In m_Rentals.Where(Function(r) r.State = ERentState.ERSBadge)
                Dim price As Double? = PriceNow(rental)
                If price.HasValue Then due += price.Value - If(rental.EstimatePayed.Value, rental.EstimatePrice.Value, 0)
            Next
            ' Earlier unpaid returns add their stored real price, less the estimate if it was
            ' paid.
            due += m_ToPay.Sum(Function(r) r.realPrice.Value - If(r.EstimatePayed.Value, r.EstimatePrice.Value, 0))
        End If
        ' The sum is always computed, but it is shown only when Pay now is ticked.
        lblDue.Text = If(chkPayNow.Checked, "Due now: " & GD.MainCurrency.FormatCurr(due), "")
    End Sub

    ''' <summary>Leaves the choices in the engine and the client in GGC.Client.</summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        If m_Client Is Nothing Then
            MsgBox("Find the client first.", MsgBoxStyle.Exclamation, Text)
            Return
        End If
        Dim rent As GGRent = GRent
        ' The engine's lists are cleared and refilled on each OK, so choices from an earlier
        ' opening are not carried over.
        rent.BadgeRentals.Clear()
        rent.ExchangeRentals.Clear()
        rent.ReturnRentals.Clear()
        rent.RFunction = CurrentFunction
        rent.returnWithPayment.Value = chkPayNow.Checked
        ' Every listed rental goes to BadgeRentals, with its state as the choice. Exchanged ones
        ' are also added to ExchangeRentals.
        For Each rental As GRental In m_Rentals
            rent.BadgeRentals.Add(rental)
            If rental.State = ERentState.ERSExchanged Then rent.ExchangeRentals.Add(rental)
        Next
        ' Unpaid earlier returns are handed over only when paying now, both in BadgeRentals and in
        ' ReturnRentals.
        If chkPayNow.Checked Then
            For Each rental As GRental In m_ToPay
                rent.BadgeRentals.Add(rental)
                rent.ReturnRentals.Add(rental)
            Next
        End If
        ' The guarantee is reset on each OK. It is built only in Rent when a type other than the
        ' empty first item is chosen.
        rent.Guarantee = Nothing
        Dim guaranteeType As GCodeItem = DirectCast(cboGuaranteeType.SelectedItem, GCodeItem)
        Dim amount As Double = New GBGlobal().GB.StringToDouble(txtGuaranteeAmount.Text)
        If CurrentFunction = ERentalFunction.ESale AndAlso guaranteeType IsNot Nothing AndAlso guaranteeType.Code <> "" Then
            rent.Guarantee = New GGuarantee()
            rent.Guarantee.PaymentTypeCode.Value = guaranteeType.Code
            rent.Guarantee.Amount.Value = amount
        End If
        ' The client and Location are what the constructor checks to reopen on this client the
        ' next time the window opens.
        GGC.Client = m_Client
        rent.Location = True
        Close()
    End Sub
End Class
