Imports GBasic
Imports GGCLient

''' <summary>
''' The window of a batch of client cards: how many, the name of their clients, the card model
''' (contract, type, end of validity) and the ticket sold with each card. A quantity above the
''' warning quantity is confirmed first.
''' </summary>
Friend Class frmCreateMultiCards
    Inherits Form

    Private ReadOnly m_CompanyCode As GBString
    ''' <summary>
    ''' The quantity above which Confirm asks first. A value of zero or less never asks.
    ''' </summary>
    Private ReadOnly m_WarningQuantity As Integer
    ''' <summary>
    ''' The quantity can only be a whole number from 1 to 9999, so Quantity never gets zero or a
    ''' negative value.
    ''' </summary>
    Private ReadOnly nudQuantity As New NumericUpDown With {.Minimum = 1, .Maximum = 9999, .Value = 1, .Width = 100}
    Private ReadOnly txtClientName As New TextBox With {.Width = 260}
    ''' <summary>
    ''' Both lists are DropDownList, so the contract and the card type can only be items offered
    ''' here.
    ''' </summary>
    Private ReadOnly cboContract As New ComboBox With {.Width = 260, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly cboCardType As New ComboBox With {.Width = 260, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly dtpEndValidity As New DateTimePicker With {.Width = 260, .Format = DateTimePickerFormat.Short}
    Private ReadOnly txtTicketCode As New TextBox With {.Width = 260}

    Public Sub New(ByVal CompanyCode As GBString, ByVal WarningQuantity As Integer)
        m_CompanyCode = CompanyCode
        m_WarningQuantity = WarningQuantity
        Text = "Client cards"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        ' The contract codes come from ContractCodes for this company, and the first one is
        ' selected.
        For Each code As String In ContractCodes(CompanyCode)
            cboContract.Items.Add(code)
        Next
        cboContract.SelectedIndex = 0
        ' Every value of ECardType is offered, and member card is selected first.
        For Each cardType As GData.GDeclaration.ECardType In [Enum].GetValues(GetType(GData.GDeclaration.ECardType))
            cboCardType.Items.Add(cardType)
        Next
        cboCardType.SelectedItem = GData.GDeclaration.ECardType.ECardTypeMemberCard
        dtpEndValidity.Value = DefaultEndValidity()

        Dim fields As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoSize = True, .Padding = New Padding(8)}
        ' Each control is placed under its label, top to bottom, in this order.
        For Each field As KeyValuePair(Of String, Control) In {
                New KeyValuePair(Of String, Control)("Number of cards", nudQuantity),
                New KeyValuePair(Of String, Control)("Name of the clients", txtClientName),
                New KeyValuePair(Of String, Control)("Contract", cboContract),
                New KeyValuePair(Of String, Control)("Card type", cboCardType),
                New KeyValuePair(Of String, Control)("End of validity", dtpEndValidity),
                New KeyValuePair(Of String, Control)("Ticket sold with each card (code and usage)", txtTicketCode)}
            fields.Controls.Add(New Label With {.Text = field.Key, .AutoSize = True})
            fields.Controls.Add(field.Value)
        Next
        Dim buttons As New FlowLayoutPanel With {.FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
        ' Cancel closes through its DialogResult. OK sets none and leaves the decision to Confirm.
        Dim cmdCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim cmdOK As Button = NewButton("OK", AddressOf Confirm)
        buttons.Controls.Add(cmdCancel)
        buttons.Controls.Add(cmdOK)
        fields.Controls.Add(buttons)
        ' Enter runs Confirm too, so the quantity check also applies there.
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        Controls.Add(fields)
    End Sub

    Private Sub Confirm()
        ' For example, with a warning quantity of 50, asking for 60 cards requires a Yes, while 50
        ' closes at once.
        If m_WarningQuantity > 0 AndAlso Quantity > m_WarningQuantity Then
            If MsgBox(Quantity & " cards will be made. Go on?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Text) <> MsgBoxResult.Yes Then Return
        End If
        DialogResult = DialogResult.OK
    End Sub

    Public ReadOnly Property Quantity As Integer
        Get
            Return CInt(nudQuantity.Value)
        End Get
    End Property

    Public ReadOnly Property ClientName As String
        Get
            Return txtClientName.Text.Trim()
        End Get
    End Property

    Public ReadOnly Property TicketCode As String
        Get
            Return txtTicketCode.Text.Trim()
        End Get
    End Property

    ''' <summary>The model of the cards: the number and the client are set for each card of the batch.</summary>
    Public ReadOnly Property BadgeModel As GBadgeHisto
        Get
            ' Each read builds a new model, so changes to one copy never reach another.
            Dim badge As New GBadgeHisto()
            badge.CompanyCode.Value = m_CompanyCode.Value
            ' Val turns the configured text into a number. For example, "12" gives 12, and text
            ' that does not start with digits gives 0.
            badge.CardSystemCode = CInt(Val(GGWGClient.GGC.CConfig.CardSystemCode.Value))
            badge.CardType = CType(cboCardType.SelectedItem, GData.GDeclaration.ECardType)
            badge.ContractCode.Value = CStr(cboContract.SelectedItem)
            ' Only the day is kept, without the time of the picker.
            badge.EndValidityDate.Value = dtpEndValidity.Value.Date
            ' The creation and delivery times are taken when the model is read, not when the
            ' window was filled.
            badge.CreationDate.Value = Now
            badge.DeliveryDate.Value = Now
            badge.Valid.Value = True
            Return badge
        End Get
    End Property
End Class
