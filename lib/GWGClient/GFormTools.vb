Imports GBasic

''' <summary>What the client windows build their controls and lists from.</summary>
Friend Module GFormTools
    ''' <summary>A button with a text, running Action when clicked.</summary>
    Friend Function NewButton(ByVal Text As String, ByVal Action As Action) As Button
        Dim button As New Button With {.Text = Text, .AutoSize = True}
        AddHandler button.Click, Sub() Action()
        Return button
    End Function

    ''' <summary>A list of rows with the columns given (text and width).</summary>
    Friend Function NewList(ByVal CheckBoxes As Boolean, ByVal ParamArray Columns() As Object) As ListView
        Dim list As New ListView With {.View = View.Details, .FullRowSelect = True, .HideSelection = False, .MultiSelect = False, .CheckBoxes = CheckBoxes, .Dock = DockStyle.Fill}
        For i As Integer = 0 To Columns.Length - 2 Step 2
            list.Columns.Add(CStr(Columns(i)), CInt(Columns(i + 1)))
        Next
        Return list
    End Function

    ''' <summary>A row of a list: its texts, and the object it stands for.</summary>
    Friend Function NewRow(ByVal Tag As Object, ByVal ParamArray Texts() As String) As ListViewItem
        Dim row As New ListViewItem(Texts)
        row.Tag = Tag
        Return row
    End Function

    ''' <summary>A day as the user reads it; "" for the null date.</summary>
    Friend Function DayText(ByVal Value As GBDate) As String
        Return Value.DateFormatString
    End Function

    ''' <summary>An amount in the main currency as the user reads it.</summary>
    Friend Function AmountText(ByVal Amount As Double) As String
        Dim mainCurrency As GData.GCurrency = New GData.GDGlobal().GD.MainCurrency
        Return If(mainCurrency Is Nothing, Amount.ToString("0.00"), mainCurrency.FormatCurr(Amount))
    End Function

    ''' <summary>"Name SurName (Code)" of a client of a company; the code alone when the client is not found.</summary>
    Friend Function ClientText(ByVal CompanyCode As GBString, ByVal ClientCode As GBString) As String
        Dim client As GGCLient.GClient = Nothing
        If ClientCode.Value <> "" AndAlso GGWGClient.GGC.FindClient(CompanyCode, ClientCode, client) Then
            Return (client.Name.Value & " " & client.SurName.Value).Trim() & " (" & client.Code.Value & ")"
        End If
        Return ClientCode.Value
    End Function

    ''' <summary>The codes of the loyalty contracts of a company (GData table Contract), "" first for none.</summary>
    Friend Function ContractCodes(ByVal CompanyCode As GBString) As List(Of String)
        Dim result As New List(Of String) From {""}
        Dim rows As DataTable = Nothing
        Using data As New GMDB()
            If data.Init(New GData.GDGlobal().GD.DSN) AndAlso data.ExecuteQueryWithResultNoNbr("SELECT Code FROM Contract WHERE CompanyCode = @p0 ORDER BY Code", rows, GGWGClient.TextOf(CompanyCode)) Then
                For Each row As DataRow In rows.Rows
                    result.Add(GBString.ConvertFromSQL(row("Code")))
                Next
            End If
        End Using
        Return result
    End Function

    ''' <summary>The end of validity offered for a new card: the end of the season, a year from now when it is not set.</summary>
    Friend Function DefaultEndValidity() As Date
        Dim config As GData.GDConfig = New GData.GDGlobal().GD.GDConfig
        If config.EndDate.DateIsNull OrElse config.EndDate.Value < Today Then Return Today.AddYears(1)
        Return config.EndDate.Value.Date
    End Function
End Module

''' <summary>
''' The card window: the number of a card, its contract, its type and its end of validity. For a
''' clone only the number is asked.
''' </summary>
Friend Class frmCard
    Inherits Form

    Private ReadOnly txtNumber As New TextBox With {.Width = 220}
    Private ReadOnly cboContract As New ComboBox With {.Width = 220, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly cboCardType As New ComboBox With {.Width = 220, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly dtpEndValidity As New DateTimePicker With {.Width = 220, .Format = DateTimePickerFormat.Short}

    ''' <summary>Builds the window for a company; Model, when given, fixes the contract, type and end of validity (a clone).</summary>
    Public Sub New(ByVal CompanyCode As GBString, ByVal Title As String, ByVal Model As GGCLient.GBadgeHisto)
        Text = Title
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        For Each code As String In ContractCodes(CompanyCode)
            cboContract.Items.Add(code)
        Next
        For Each cardType As GData.GDeclaration.ECardType In [Enum].GetValues(GetType(GData.GDeclaration.ECardType))
            cboCardType.Items.Add(cardType)
        Next
        cboContract.SelectedIndex = 0
        cboCardType.SelectedItem = GData.GDeclaration.ECardType.ECardTypeMemberCard
        dtpEndValidity.Value = DefaultEndValidity()
        If Model IsNot Nothing Then
            If Not cboContract.Items.Contains(Model.ContractCode.Value) Then cboContract.Items.Add(Model.ContractCode.Value)
            cboContract.SelectedItem = Model.ContractCode.Value
            cboCardType.SelectedItem = Model.CardType
            If Not Model.EndValidityDate.DateIsNull Then dtpEndValidity.Value = Model.EndValidityDate.Value
            cboContract.Enabled = False
            cboCardType.Enabled = False
            dtpEndValidity.Enabled = False
        End If
        Dim fields As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoSize = True, .Padding = New Padding(8)}
        fields.Controls.Add(New Label With {.Text = "Card number", .AutoSize = True})
        fields.Controls.Add(txtNumber)
        fields.Controls.Add(New Label With {.Text = "Contract", .AutoSize = True})
        fields.Controls.Add(cboContract)
        fields.Controls.Add(New Label With {.Text = "Card type", .AutoSize = True})
        fields.Controls.Add(cboCardType)
        fields.Controls.Add(New Label With {.Text = "End of validity", .AutoSize = True})
        fields.Controls.Add(dtpEndValidity)
        Dim buttons As New FlowLayoutPanel With {.FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
        Dim cmdCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim cmdOK As New Button With {.Text = "OK"}
        AddHandler cmdOK.Click, Sub()
                                    If txtNumber.Text.Trim() = "" Then
                                        MsgBox("Type the number of the card.", MsgBoxStyle.Exclamation, Text)
                                    Else
                                        DialogResult = DialogResult.OK
                                    End If
                                End Sub
        buttons.Controls.Add(cmdCancel)
        buttons.Controls.Add(cmdOK)
        fields.Controls.Add(buttons)
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        Controls.Add(fields)
    End Sub

    ''' <summary>A card of a client of a company, of the company's card system, as the window describes it.</summary>
    Public Function MakeBadge(ByVal CompanyCode As String, ByVal ClientCode As String) As GGCLient.GBadgeHisto
        Dim badge As New GGCLient.GBadgeHisto()
        badge.CompanyCode.Value = CompanyCode
        badge.Client_Code.Value = ClientCode
        badge.NumBadge.Value = txtNumber.Text.Trim()
        badge.CardSystemCode = CInt(Val(GGWGClient.GGC.CConfig.CardSystemCode.Value))
        badge.CardType = CType(cboCardType.SelectedItem, GData.GDeclaration.ECardType)
        badge.ContractCode.Value = CStr(cboContract.SelectedItem)
        badge.EndValidityDate.Value = dtpEndValidity.Value.Date
        badge.CreationDate.Value = Now
        badge.DeliveryDate.Value = Now
        badge.Valid.Value = True
        Return badge
    End Function
End Class
