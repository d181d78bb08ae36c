Imports GBasic
Imports GGCLient

''' <summary>
''' The client window: the search of the clients of a company (when allowed), the form of the client
''' shown and the list of his cards. Its buttons follow the rights it is given. OK chooses the client
''' shown (ChosenClient) with the card selected, or his newest valid card (ChosenBadge); a new or
''' changed client is saved first.
''' </summary>
Friend Class frmClient
    Inherits Form

    ''' <summary>What the cashier may do in the window.</summary>
    Friend Class Rights
        ''' <summary>
        ''' Each right is fixed when the window is made. UpdateButtons reads them to enable the form
        ''' and the buttons, and NewClient and ChooseClient check Create and Update again before
        ''' acting.
        ''' </summary>
        Public ReadOnly Update As Boolean
        Public ReadOnly UpdateLoyalty As Boolean
        Public ReadOnly BlockCard As Boolean
        Public ReadOnly DeleteCard As Boolean
        Public ReadOnly CloneCard As Boolean
        Public ReadOnly Create As Boolean

        Public Sub New(ByVal Update As Boolean, ByVal UpdateLoyalty As Boolean, ByVal BlockCard As Boolean, ByVal DeleteCard As Boolean, ByVal CloneCard As Boolean, ByVal Create As Boolean)
            Me.Update = Update
            Me.UpdateLoyalty = UpdateLoyalty
            Me.BlockCard = BlockCard
            Me.DeleteCard = DeleteCard
            Me.CloneCard = CloneCard
            Me.Create = Create
        End Sub
    End Class

    ''' <summary>
    ''' The window keeps its own GBString, built from the text of the company code it is given.
    ''' Every lookup, search and new record of the window uses it.
    ''' </summary>
    Private ReadOnly m_CompanyCode As GBString
    Private ReadOnly m_Mode As ECallMode
    Private ReadOnly m_Rights As Rights
    Private ReadOnly m_FamilyOnly As Boolean
    ''' <summary>
    ''' The client shown. It is Nothing when no client is shown, which disables OK, Save and every
    ''' card button.
    ''' </summary>
    Private m_Client As GClient
    ''' <summary>
    ''' True only between NewClient and a successful save. ShowClient clears it, so every other
    ''' client shown counts as already recorded.
    ''' </summary>
    Private m_IsNew As Boolean
    ''' <summary>
    ''' The code NextClientCode gave to the latest new client. SaveClient moves the cash desk's
    ''' counter on only when the saved new client still carries this code.
    ''' </summary>
    Private m_NewCode As String = ""

    Private ReadOnly txtSearch As New TextBox With {.Width = 220}
    Private ReadOnly lvwClients As ListView = NewList(False, "Code", 90, "Surname", 110, "Name", 100, "Town", 90, "Family", 70)
    Private ReadOnly lvwCards As ListView = NewList(False, "Card", 85, "Contract", 60, "Type", 100, "Created", 70, "End", 70, "State", 55, "Deposit", 50)
    Private ReadOnly txtCode As New TextBox With {.ReadOnly = True, .Width = 260}
    ''' <summary>
    ''' One editable combo per client field that has an info list. ShowClient fills them and
    ''' SaveClient reads them back, so a field added here also needs a line in SaveClient.
    ''' </summary>
    Private ReadOnly m_Fields As New Dictionary(Of EInfoClient, ComboBox)
    Private ReadOnly txtClientType As New TextBox With {.Width = 260}
    Private ReadOnly txtContractCustomer As New TextBox With {.Width = 260}
    Private ReadOnly txtFamily As New TextBox With {.Width = 260}
    Private ReadOnly chkNPAI As New CheckBox With {.Text = "Mail comes back (NPAI)", .AutoSize = True}
    Private ReadOnly chkValid As New CheckBox With {.Text = "Valid", .AutoSize = True}
    Private ReadOnly pnlForm As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True, .Dock = DockStyle.Top, .Padding = New Padding(4)}
    Private cmdNew, cmdSave, cmdOK, cmdNewCard, cmdCloneCard, cmdBlockCard, cmdDeleteCard As Button

    ''' <summary>The contract customer of a new client.</summary>
    Public Property DefaultContractCustomer As String = ""

    ''' <summary>The client chosen with OK; Nothing otherwise.</summary>
    Public ReadOnly Property ChosenClient As GClient

    ''' <summary>The card the client was chosen through: the one selected, or his newest valid card; Nothing when none.</summary>
    Public ReadOnly Property ChosenBadge As GBadgeHisto

    ''' <summary>
    ''' Every call to the client library in this window goes through this shared GGWGClient.GGC
    ''' object, including its Error and its transaction.
    ''' </summary>
    Private ReadOnly Property GGC As GGGCLient
        Get
            Return GGWGClient.GGC
        End Get
    End Property

    Public Sub New(ByVal CompanyCode As GBString, ByVal Mode As ECallMode, ByVal Rights As Rights, ByVal AllowSearch As Boolean, ByVal FamilyOnly As Boolean)
        m_CompanyCode = New GBString(GGWGClient.TextOf(CompanyCode))
        m_Mode = Mode
        m_Rights = Rights
        m_FamilyOnly = FamilyOnly
        ' The search list adds a 500-wide column on the left, so the window is wider only when
        ' searching is allowed.
        ClientSize = New Size(If(AllowSearch, 1000, 640), 620)
        StartPosition = FormStartPosition.CenterScreen
        MinimizeBox = False
        ShowInTaskbar = False

        ' The form of the client: the fields that extra information can be filled from offer the
        ' items of their info lists.
        AddField("Code", txtCode)
        ' Each field given an EInfoClient becomes a combo in m_Fields. The others are plain
        ' controls whose values ShowClient and SaveClient read and write one by one.
        AddField("Surname", EInfoClient.EICSurName)
        AddField("Name", EInfoClient.EICName)
        AddField("Client type", txtClientType)
        AddField("Address", EInfoClient.EICAddress1)
        AddField("", EInfoClient.EICAddress2)
        AddField("", EInfoClient.EICAddress3)
        AddField("Post code", EInfoClient.EICPostCode)
        AddField("Town", EInfoClient.EICTown)
        AddField("Birth date", EInfoClient.EICBirthDate)
        AddField("Comment", EInfoClient.EICComment)
        AddField("External reference", EInfoClient.EICExternalRef)
        AddField("Contract customer", txtContractCustomer)
        AddField("Family", txtFamily)
        AddField("", chkNPAI)
        AddField("", chkValid)

        Dim cardButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
        cmdNewCard = NewButton("New card", AddressOf NewCard)
        cmdCloneCard = NewButton("Clone card", AddressOf CloneCard)
        cmdBlockCard = NewButton("Block / unblock", AddressOf BlockCard)
        cmdDeleteCard = NewButton("Delete card", AddressOf DeleteCard)
        cardButtons.Controls.AddRange({cmdNewCard, cmdCloneCard, cmdBlockCard, cmdDeleteCard})
        Dim grpCards As New GroupBox With {.Text = "Cards", .Dock = DockStyle.Fill}
        grpCards.Controls.Add(lvwCards)
        grpCards.Controls.Add(cardButtons)
        ' Selecting a card changes which card buttons may be used, so the buttons are worked out
        ' again.
        AddHandler lvwCards.SelectedIndexChanged, Sub() UpdateButtons()

        Dim pnlClient As New Panel With {.Dock = DockStyle.Fill}
        pnlClient.Controls.Add(grpCards)
        ' grpCards fills the panel, and pnlForm is added after it. Docked controls added later
        ' take their edge first, so the form keeps the top and the cards fill the rest.
        pnlClient.Controls.Add(pnlForm)

        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
        ' Cancel only closes with DialogResult.Cancel. ChosenClient and ChosenBadge then stay
        ' Nothing.
        Dim cmdCancel As Button = NewButton("Cancel", Sub() DialogResult = DialogResult.Cancel)
        cmdOK = NewButton("OK", AddressOf ChooseClient)
        cmdSave = NewButton("Save", Sub() SaveClient())
        cmdNew = NewButton("New client", AddressOf NewClient)
        buttons.Controls.AddRange({cmdCancel, cmdOK, cmdSave, cmdNew})
        CancelButton = cmdCancel

        ' pnlClient fills the window and is added before the search list, the search bar and the
        ' button bar. Those docked controls therefore take their edges first, and the client panel
        ' fills what remains.
        Controls.Add(pnlClient)
        If AllowSearch Then
            Dim pnlSearch As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
            Dim cmdSearch As Button = NewButton("Search", AddressOf Search)
            pnlSearch.Controls.Add(New Label With {.Text = If(FamilyOnly, "Client of a family", "Client, town or card"), .AutoSize = True, .Anchor = AnchorStyles.Left})
            pnlSearch.Controls.Add(txtSearch)
            pnlSearch.Controls.Add(cmdSearch)
            ' Enter in the search box runs the search. SuppressKeyPress keeps the key from
            ' reaching the text box or the form afterwards.
            AddHandler txtSearch.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                              If e.KeyCode = Keys.Enter Then
                                                  Search()
                                                  e.SuppressKeyPress = True
                                              End If
                                          End Sub
            lvwClients.Dock = DockStyle.Left
            lvwClients.Width = 500
            ' Selecting a row shows that client with no card selected. Search selects the first
            ' row, so a search with results always shows its first client.
            AddHandler lvwClients.SelectedIndexChanged, Sub()
                                                            If lvwClients.SelectedItems.Count > 0 Then ShowClient(CType(lvwClients.SelectedItems(0).Tag, GClient), "")
                                                        End Sub
            ' A double click chooses the client that its first click has just shown.
            AddHandler lvwClients.DoubleClick, Sub() ChooseClient()
            Controls.Add(lvwClients)
            Controls.Add(pnlSearch)
        End If
        Controls.Add(buttons)
        ' The window opens empty, with OK, Save and every card button disabled until a client is
        ' shown or started.
        ShowClient(Nothing, "")
    End Sub

    Private Sub AddField(ByVal Label As String, ByVal Field As Control)
        pnlForm.Controls.Add(New Label With {.Text = Label, .AutoSize = True, .Anchor = AnchorStyles.Left})
        pnlForm.Controls.Add(Field)
    End Sub

    ''' <summary>A field of the client that extra information is filled from: typed, or one of the items of its info list.</summary>
    Private Sub AddField(ByVal Label As String, ByVal InfoClient As EInfoClient)
        Dim field As New ComboBox With {.Width = 260, .DropDownStyle = ComboBoxStyle.DropDown}
        ' The items come from the company's info list for that field. The combo stays DropDown, so
        ' the cashier can still type a value that is not in the list.
        For Each item As String In GGC.InfoListItems(m_CompanyCode, InfoClient)
            field.Items.Add(item)
        Next
        m_Fields(InfoClient) = field
        AddField(Label, field)
    End Sub

    ' ---- The client shown ----

    ''' <summary>Shows a client of the company, with the card NumBadge selected; False, with GGC.Error set, when he is not found.</summary>
    Public Function OpenClient(ByVal ClientCode As String, ByVal NumBadge As String) As Boolean
        Dim client As GClient = Nothing
        ' FindClient fills client only when it returns True. Otherwise the client already shown
        ' stays on screen.
        If Not GGC.FindClient(m_CompanyCode, New GBString(ClientCode), client) Then Return False
        ShowClient(client, NumBadge)
        Return True
    End Function

    ''' <summary>Starts a new client (when creating is allowed), with the next code of this cash desk.</summary>
    Public Sub NewClient()
        ' Without the Create right nothing happens, even when this is called from outside the
        ' window.
        If Not m_Rights.Create Then Return
        Dim client As New GClient()
        client.CompanyCode.Value = m_CompanyCode.Value
        m_NewCode = GGC.NextClientCode()
        client.Code.Value = m_NewCode
        ' The company code of the contract customer is filled only along with a default contract
        ' customer, the same rule SaveClient applies.
        client.ContractCustomer_CompanyCode.Value = If(DefaultContractCustomer = "", "", m_CompanyCode.Value)
        client.ContractCustomer_Code.Value = DefaultContractCustomer
        ShowClient(client, "")
        ' This must come after ShowClient, because ShowClient resets m_IsNew to False.
        m_IsNew = True
        ' Clearing the search selection keeps a later selection change from replacing the new
        ' client without a save.
        lvwClients.SelectedItems.Clear()
        UpdateButtons()
        m_Fields(EInfoClient.EICSurName).Focus()
    End Sub

    Private Sub ShowClient(ByVal Client As GClient, ByVal NumBadge As String)
        m_Client = Client
        m_IsNew = False
        ' Showing Nothing still fills every field, from an empty GClient, so nothing is left over
        ' from the client shown before.
        Dim shown As GClient = If(Client, New GClient())
        txtCode.Text = shown.Code.Value
        For Each field As KeyValuePair(Of EInfoClient, ComboBox) In m_Fields
            field.Value.Text = GGC.InfoClientValue(shown, field.Key)
        Next
        txtClientType.Text = shown.ClientType.Value
        txtContractCustomer.Text = shown.ContractCustomer_Code.Value
        txtFamily.Text = shown.Family_Code.Value
        chkNPAI.Checked = shown.NPAI.Value
        chkValid.Checked = shown.Valid.Value
        ShowCards(NumBadge)
        UpdateButtons()
    End Sub

    Private Sub ShowCards(ByVal NumBadge As String)
        Dim badge As GBadgeHisto = Nothing
        lvwCards.Items.Clear()
        ' A client being created has no recorded cards, so the list is left empty.
        If m_Client Is Nothing OrElse m_IsNew Then Return
        Dim found As Boolean = m_Client.FindFirstBadgeHisto(badge)
        Do While found
            ' A blocked card is shown as "Blocked" whatever its dates. A card with Valid set is
            ' "Valid" or "Expired" according to IsValid.
            Dim state As String = If(Not badge.Valid.Value, "Blocked", If(badge.IsValid(), "Valid", "Expired"))
            ' Each row keeps its GBadgeHisto in Tag. SelectedCard and ChooseClient read the card
            ' back from there.
            Dim row As ListViewItem = NewRow(badge, badge.NumBadge.Value, badge.ContractCode.Value, badge.CardType.ToString(), DayText(badge.CreationDate), DayText(badge.EndValidityDate), state, If(badge.UnpaidCard.Value, "Unpaid", ""))
            lvwCards.Items.Add(row)
            ' Only the first row whose number equals NumBadge is selected. An empty NumBadge
            ' leaves the list unselected.
            If NumBadge <> "" AndAlso badge.NumBadge.Value = NumBadge AndAlso lvwCards.SelectedItems.Count = 0 Then row.Selected = True
            found = m_Client.FindNextBadgeHisto(badge)
        Loop
    End Sub

    Private ReadOnly Property SelectedCard As GBadgeHisto
        Get
            Return If(lvwCards.SelectedItems.Count = 0, Nothing, CType(lvwCards.SelectedItems(0).Tag, GBadgeHisto))
        End Get
    End Property

    Private Sub UpdateButtons()
        ' A client being created needs Create, and a recorded one needs Update. For example, with
        ' Create but not Update, a new client can be typed and saved, but a client found by the
        ' search cannot be changed.
        Dim editable As Boolean = m_Client IsNot Nothing AndAlso If(m_IsNew, m_Rights.Create, m_Rights.Update)
        For Each control As Control In pnlForm.Controls
            ' Every input of the form follows editable, except its labels and the code, which
            ' stays read-only.
            If Not TypeOf control Is Label AndAlso control IsNot txtCode Then control.Enabled = editable
        Next
        cmdNew.Enabled = m_Rights.Create
        cmdSave.Enabled = editable
        cmdOK.Enabled = m_Client IsNot Nothing
        ' Cards belong to a recorded client only, so each card button needs a client that is shown
        ' and not new. Clone, block and delete also need a selected card.
        Dim saved As Boolean = m_Client IsNot Nothing AndAlso Not m_IsNew
        cmdNewCard.Enabled = saved AndAlso m_Rights.UpdateLoyalty
        cmdCloneCard.Enabled = saved AndAlso m_Rights.CloneCard AndAlso SelectedCard IsNot Nothing
        cmdBlockCard.Enabled = saved AndAlso m_Rights.BlockCard AndAlso SelectedCard IsNot Nothing
        cmdDeleteCard.Enabled = saved AndAlso m_Rights.DeleteCard AndAlso SelectedCard IsNot Nothing
    End Sub

    Private Sub Search()
        lvwClients.Items.Clear()
        ' FindClients gets the typed text as it is, along with m_FamilyOnly, and does all the
        ' matching. Each row keeps its GClient in Tag.
        For Each client As GClient In GGC.FindClients(m_CompanyCode, txtSearch.Text, m_FamilyOnly)
            lvwClients.Items.Add(NewRow(client, client.Code.Value, client.SurName.Value, client.Name.Value, client.Town.Value, client.Family_Code.Value))
        Next
        If lvwClients.Items.Count = 0 Then
            ' With no result, the client shown before is cleared so that OK cannot choose him from
            ' a search that found no one.
            ShowClient(Nothing, "")
            MsgBox("No client found.", MsgBoxStyle.Information, Text)
        Else
            ' Selecting the first row raises SelectedIndexChanged, which shows that client.
            lvwClients.Items(0).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Writes the form into the client shown and saves him: a new one (who needs a name) is
    ''' recorded, and the cash desk's counter moved on when he took its code; a known one is written
    ''' back. A family code not known yet makes the family. False, with the error shown, when he
    ''' can't be saved.
    ''' </summary>
    Private Function SaveClient() As Boolean
        If m_Client Is Nothing Then Return False
        Dim birthDate As Date
        Dim birthText As String = m_Fields(EInfoClient.EICBirthDate).Text.Trim()
        ' An empty birth date is allowed and clears the date below. Any other text must parse as a
        ' date, or nothing is written into the client.
        If birthText <> "" AndAlso Not Date.TryParse(birthText, birthDate) Then
            MsgBox("The birth date is not a date.", MsgBoxStyle.Exclamation, Text)
            Return False
        End If
        ' Only a new client must have a surname or a name. A recorded client may be saved with
        ' both empty.
        If m_IsNew AndAlso m_Fields(EInfoClient.EICSurName).Text.Trim() = "" AndAlso m_Fields(EInfoClient.EICName).Text.Trim() = "" Then
            MsgBox("Type the name of the client.", MsgBoxStyle.Exclamation, Text)
            Return False
        End If
        ' The form is written into m_Client before the transaction starts. If the save fails, the
        ' object keeps the typed values, while the window still shows them.
        With m_Client
            .Name.Value = m_Fields(EInfoClient.EICName).Text.Trim()
            .SurName.Value = m_Fields(EInfoClient.EICSurName).Text.Trim()
            .ClientType.Value = txtClientType.Text.Trim()
            .Address1.Value = m_Fields(EInfoClient.EICAddress1).Text.Trim()
            .Address2.Value = m_Fields(EInfoClient.EICAddress2).Text.Trim()
            .Address3.Value = m_Fields(EInfoClient.EICAddress3).Text.Trim()
            .PostCode.Value = m_Fields(EInfoClient.EICPostCode).Text.Trim()
            .Town.Value = m_Fields(EInfoClient.EICTown).Text.Trim()
            If birthText = "" Then .BirthDate.SetDateNull() Else .BirthDate.Value = birthDate
            .Comment.Value = m_Fields(EInfoClient.EICComment).Text.Trim()
            .CExternalRef.Value = m_Fields(EInfoClient.EICExternalRef).Text.Trim()
            .ContractCustomer_Code.Value = txtContractCustomer.Text.Trim()
            ' The contract customer's company code is set only along with a contract customer
            ' code. For example, "" gives "", and "C12" gives the window's company code.
            .ContractCustomer_CompanyCode.Value = If(.ContractCustomer_Code.Value = "", "", m_CompanyCode.Value)
            .Family_Code.Value = txtFamily.Text.Trim()
            .NPAI.Value = chkNPAI.Checked
            .Valid.Value = chkValid.Checked
        End With
        ' The new family and the client are saved inside one transaction. EndTransaction gets the
        ' outcome so far, and its result decides whether the save counts.
        Dim ok As Boolean = GGC.BeginTransaction()
        If ok AndAlso m_Client.Family_Code.Value <> "" Then
            Dim family As GFamily = Nothing
            ' A family code that FindFamily does not know creates that family, labelled with the
            ' client's surname. A known family is left as it is.
            If Not GGC.FindFamily(m_CompanyCode, m_Client.Family_Code, family) Then
                family = New GFamily()
                family.CompanyCode.Value = m_CompanyCode.Value
                family.Code.Value = m_Client.Family_Code.Value
                family.Label.Value = m_Client.SurName.Value
                ok = family.AddNew(False)
            End If
        End If
        If ok Then ok = If(m_IsNew, m_Client.AddNew(False), m_Client.Update(False))
        ok = GGC.EndTransaction(ok)
        If Not ok Then
            GUI.GErrorMessage.Display(GGC.Error, False, Text)
            Return False
        End If
        ' The counter moves on only after a successful save of a new client whose code is still
        ' the one taken in NewClient.
        If m_IsNew AndAlso m_Client.Code.Value = m_NewCode Then GGC.LastClientCode = GGC.LastClientCode + 1
        Dim saved As GClient = m_Client
        ' Showing the client again clears m_IsNew and loads his recorded cards, which enables the
        ' card buttons.
        ShowClient(saved, "")
        Return True
    End Function

    ''' <summary>Chooses the client shown, saved first when he is new or may be changed.</summary>
    Private Sub ChooseClient()
        If m_Client Is Nothing Then Return
        ' A client being created, or one the cashier may change, is saved before he is chosen. A
        ' failed save keeps the window open with nothing chosen.
        If (m_IsNew OrElse m_Rights.Update) AndAlso Not SaveClient() Then Return
        _ChosenClient = m_Client
        _ChosenBadge = SelectedCard
        If _ChosenBadge Is Nothing Then
            ' Without a selected card, the first row for which IsValid is true is taken, in the
            ' order ShowCards listed the cards. With none, ChosenBadge stays Nothing.
            For Each row As ListViewItem In lvwCards.Items
                If CType(row.Tag, GBadgeHisto).IsValid() Then
                    _ChosenBadge = CType(row.Tag, GBadgeHisto)
                    Exit For
                End If
            Next
        End If
        DialogResult = DialogResult.OK
    End Sub

    ' ---- The cards of the client ----

    ''' <summary>
    ''' Records a card handed to the client shown. A number that another client holds as a valid
    ''' card is refused. When the company charges a deposit for a card (CConfig.CautionTicketCode),
    ''' the card is unpaid and, for the sale, its deposit goes to GGC.collCautions.
    ''' </summary>
    Private Function HandOut(ByVal Badge As GBadgeHisto) As Boolean
        Dim holder As GBadgeHisto = Nothing
        ' A card number found with another client code is refused before anything is written. A
        ' number already held by this same client passes this check.
        If GGC.FindBadgeHistoFromSerialNumber(m_CompanyCode, Badge.NumBadge, True, holder) AndAlso holder.Client_Code.Value <> Badge.Client_Code.Value Then
            MsgBox("Card " & Badge.NumBadge.Value & " is held by client " & holder.Client_Code.Value & ".", MsgBoxStyle.Exclamation, Text)
            Return False
        End If
        Dim deposit As String = GGC.CConfig.CautionTicketCode.Value
        ' The card is unpaid exactly when a deposit ticket code is configured. For example, an
        ' empty CautionTicketCode gives a card that is already paid.
        Badge.UnpaidCard.Value = deposit <> ""
        If Not Badge.AddNew(True) Then
            GUI.GErrorMessage.Display(GGC.Error, False, Text)
            Return False
        End If
        ' The deposit is queued only in sale mode, one entry for each card handed out.
        ' collCautions is created on first use.
        If Badge.UnpaidCard.Value AndAlso m_Mode = ECallMode.ECMSale Then
            If GGC.collCautions Is Nothing Then GGC.collCautions = New GCollectionGBString()
            GGC.collCautions.Add(New GBString(deposit))
        End If
        Return True
    End Function

    Private Sub NewCard()
        ' NewCard is reached only through its button, which needs a recorded client, so m_Client
        ' is set here.
        Using window As New frmCard(m_CompanyCode, "New card", Nothing)
            If window.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim badge As GBadgeHisto = window.MakeBadge(m_CompanyCode.Value, m_Client.Code.Value)
            ' On success the list is reloaded with the new card selected.
            If HandOut(badge) Then ShowCards(badge.NumBadge.Value)
        End Using
        UpdateButtons()
    End Sub

    ''' <summary>Hands out a new card in place of the one selected, with its contract, type and end of validity; the old card is blocked.</summary>
    Private Sub CloneCard()
        Dim original As GBadgeHisto = SelectedCard
        If original Is Nothing Then Return
        Using window As New frmCard(m_CompanyCode, "Clone card " & original.NumBadge.Value, original)
            If window.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim badge As GBadgeHisto = window.MakeBadge(m_CompanyCode.Value, m_Client.Code.Value)
            ' The new card keeps the card system of the card it replaces.
            badge.CardSystemCode = original.CardSystemCode
            ' When the new card is refused or not recorded, the original stays valid and the list
            ' is unchanged.
            If Not HandOut(badge) Then Return
            original.Valid.Value = False
            ' A failed block of the original only shows the error. The new card is already
            ' recorded and is selected below.
            If Not original.Update(True) Then GUI.GErrorMessage.Display(GGC.Error, False, Text)
            ShowCards(badge.NumBadge.Value)
        End Using
        UpdateButtons()
    End Sub

    Private Sub BlockCard()
        Dim badge As GBadgeHisto = SelectedCard
        If badge Is Nothing Then Return
        ' Each press flips Valid. For example, a valid card becomes "Blocked", and a blocked one
        ' becomes "Valid" or "Expired" according to its dates.
        badge.Valid.Value = Not badge.Valid.Value
        If Not badge.Update(True) Then GUI.GErrorMessage.Display(GGC.Error, False, Text)
        ShowCards(badge.NumBadge.Value)
        UpdateButtons()
    End Sub

    Private Sub DeleteCard()
        Dim badge As GBadgeHisto = SelectedCard
        If badge Is Nothing Then Return
        If MsgBox("Delete card " & badge.NumBadge.Value & "?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Text) <> MsgBoxResult.Yes Then Return
        ' After a failed delete the error is shown, and the list is still reloaded from the
        ' client's cards.
        If Not badge.Delete(True) Then GUI.GErrorMessage.Display(GGC.Error, False, Text)
        ' The list is reloaded with nothing selected, so UpdateButtons disables clone, block and
        ' delete.
        ShowCards("")
        UpdateButtons()
    End Sub
End Class
