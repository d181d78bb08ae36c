''' <summary>
''' The window of a free-time card: the card, its client (with his photo) and contract, its credit
''' and insurance, and the buttons of what the cashier may do, each with its amount: the add-ons,
''' the repayment, the transfer of the insurance into credit, or, for a card with nothing left,
''' the repayment of its guarantee; then the card's consumption, another card (or its key) and
''' the client (or its key).
''' </summary>
Friend Class frmFreeTime
    Inherits Form

    Private ReadOnly m_Param As GParamShow

    ''' <summary>What the cashier chose; EClose when the window was closed.</summary>
    Public Property Action As GDeclaration.EShowAction = GDeclaration.EShowAction.EClose

    Public Sub New(ByVal Param As GParamShow, ByVal CardNumber As String)
        m_Param = Param
        Text = "Free time " & If(Param.SerialNumber <> "", Param.SerialNumber, CardNumber)
        KeyPreview = True

        Dim info As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoScroll = True}
        For Each line As String() In {({"Card", Param.SerialNumber}), ({"Valid until", Param.DateValidity}), ({"Client", Param.ClientName}), ({"Contract", Param.ContractName}),
                                      ({"Last use", Param.LastUse}), ({"Ski credit", Param.CreditSki}), ({"Insurance", Param.CreditInsurance}), ({"Insurance left", Param.InsuranceRemain})}
            info.Controls.Add(New Label With {.Text = line(0), .AutoSize = True})
            info.Controls.Add(New Label With {.Text = line(1), .AutoSize = True})
        Next
        If Param.ShowError Then
            info.Controls.Add(New Label With {.Text = New GBasic.GBGlobal().GB.Error.message.Message, .AutoSize = True, .ForeColor = Color.Red}, 0, info.RowCount)
            info.SetColumnSpan(info.Controls(info.Controls.Count - 1), 2)
        End If
        Dim photo As New PictureBox With {.Dock = DockStyle.Right, .Width = 140, .SizeMode = PictureBoxSizeMode.Zoom}
        If Param.ClientPhotoPath <> "" AndAlso IO.File.Exists(Param.ClientPhotoPath) Then
            Try
                photo.Image = New Bitmap(New IO.MemoryStream(IO.File.ReadAllBytes(Param.ClientPhotoPath)))
            Catch ex As ArgumentException
            End Try
        End If

        Dim actions As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
        Dim guaranteeOnly As Boolean = Param.RepayGuaranteeMode
        AddButton(actions, "&Day " & Param.AddOnAmountDay, GDeclaration.EShowAction.EDayAddOn, Param.AllowDayAddOn AndAlso Not guaranteeOnly)
        AddButton(actions, "&Half day " & Param.AddOnAmountHalfDay, GDeclaration.EShowAction.EHalfDayAddOn, Param.AllowHalfDayAddOn AndAlso Not guaranteeOnly)
        AddButton(actions, "&Night " & Param.AddOnAmountNight, GDeclaration.EShowAction.ENightAddOn, Param.AllowNightAddOn AndAlso Not guaranteeOnly)
        AddButton(actions, "&Repayment " & Param.AmountRepayment, GDeclaration.EShowAction.ERepayment, Param.AllowRepayment AndAlso Not guaranteeOnly)
        AddButton(actions, "&Transfer", GDeclaration.EShowAction.ETransfert, Param.AllowTransfert AndAlso Not guaranteeOnly)
        AddButton(actions, "&Guarantee " & Param.AmountGuarantee, GDeclaration.EShowAction.EGuaranteeRepeament, Param.AllowRepayment AndAlso guaranteeOnly)
        AddButton(actions, "&Consumption", GDeclaration.EShowAction.EShowConso, True)
        AddButton(actions, "New &read", GDeclaration.EShowAction.ENewRead, True)
        AddButton(actions, "C&lient", GDeclaration.EShowAction.EOpenClient, True)
        Dim cmdClose As New Button With {.Text = New GUI.GUIGlobal().GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDGlobalClose), .AutoSize = True}
        AddHandler cmdClose.Click, Sub() Close()
        actions.Controls.Add(cmdClose)
        CancelButton = cmdClose

        Controls.Add(info)
        Controls.Add(photo)
        Controls.Add(actions)
        ClientSize = New Size(620, 360)
        StartPosition = FormStartPosition.CenterScreen
        AddHandler KeyDown, AddressOf frmFreeTime_KeyDown
    End Sub

    Private Sub AddButton(ByVal Panel As FlowLayoutPanel, ByVal Caption As String, ByVal Choice As GDeclaration.EShowAction, ByVal Enabled As Boolean)
        Dim button As New Button With {.Text = Caption.Trim(), .AutoSize = True, .Enabled = Enabled}
        AddHandler button.Click, Sub() Choose(Choice)
        Panel.Controls.Add(button)
    End Sub

    Private Sub Choose(ByVal Choice As GDeclaration.EShowAction)
        Action = Choice
        Close()
    End Sub

    ''' <summary>The keys of the sale that read another card or open the client do so here too.</summary>
    Private Sub frmFreeTime_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyData = Keys.None Then Return
        If e.KeyData = m_Param.TapeNewRead Then
            Choose(GDeclaration.EShowAction.ENewRead)
        ElseIf e.KeyData = m_Param.TapeOpenClient Then
            Choose(GDeclaration.EShowAction.EOpenClient)
        End If
    End Sub
End Class
