''' <summary>
''' The window of a ski-time credit: the cashier scans or types the barcode of each ticket given
''' back (Enter adds it, up to a number of tickets when one is set), sees its credit and the
''' total, and confirms with OK. Another card, when offered, tells that another card follows.
''' </summary>
Friend Class frmTempoCredit
    Inherits Form

    Private ReadOnly m_Component As GGTEMPO
    Private ReadOnly m_CompanyCode As String
    Private ReadOnly m_Model As GManagementModel
    Private ReadOnly m_OperationDate As Date
    ''' <summary>
    ''' Zero stands for no limit: the credit of a card is opened with 0, the instant credit of a
    ''' sale with its NumberOfUnit.
    ''' </summary>
    Private ReadOnly m_MaxTickets As Integer
    Private ReadOnly txtBarCode As New TextBox With {.Width = 200}
    Private ReadOnly lstCredits As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
    Private ReadOnly lblTotal As New Label With {.AutoSize = True}
    Private ReadOnly chkAnotherCard As New CheckBox With {.Text = "&Another card", .AutoSize = True}
    Private ReadOnly cmdOK As New Button With {.AutoSize = True}
    Private ReadOnly cmdCancel As New Button With {.AutoSize = True}

    ''' <summary>The credits of the tickets given.</summary>
    Public ReadOnly Property Details As New GCollectionGDetailCredit()
    ''' <summary>True when the window was left with OK.</summary>
    Public Property Confirmed As Boolean
    ''' <summary>True when the cashier passes another card after this one.</summary>
    Public ReadOnly Property WantRetry As Boolean
        Get
            ' The box can't be ticked while it is hidden, so a window opened without
            ' OfferAnotherCard always gives False.
            Return chkAnotherCard.Checked
        End Get
    End Property

    Public Sub New(ByVal Component As GGTEMPO, ByVal CompanyCode As String, ByVal Model As GManagementModel, ByVal OperationDate As Date, ByVal Title As String, ByVal MaxTickets As Integer, ByVal OfferAnotherCard As Boolean)
        m_Component = Component
        m_CompanyCode = CompanyCode
        m_Model = Model
        m_OperationDate = OperationDate
        m_MaxTickets = MaxTickets
        Dim translator As GUI.GTranslator = New GUI.GUIGlobal().GU.Translator
        cmdOK.Text = translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDGlobalOK)
        cmdCancel.Text = translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDGlobalCancel)
        chkAnotherCard.Visible = OfferAnotherCard
        Text = Title

        Dim top As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        top.Controls.AddRange({New Label With {.Text = "Ticket barcode", .AutoSize = True, .Anchor = AnchorStyles.Left}, txtBarCode})
        Dim bottom As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
        ' The right-to-left flow puts Cancel at the right edge, then OK, the check box and the
        ' total to their left.
        bottom.Controls.AddRange({cmdCancel, cmdOK, chkAnotherCard, lblTotal})
        ' The list goes in before the two panels, so it is docked last and fills only the room
        ' they leave.
        Controls.Add(lstCredits)
        Controls.Add(top)
        Controls.Add(bottom)
        ClientSize = New Size(460, 300)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        CancelButton = cmdCancel
        AddHandler txtBarCode.KeyDown, AddressOf txtBarCode_KeyDown
        ' Only OK sets Confirmed. Cancel, Escape or the title bar close the window with it False,
        ' and the callers then credit nothing.
        AddHandler cmdOK.Click, Sub()
                                    Confirmed = True
                                    Close()
                                End Sub
        AddHandler cmdCancel.Click, Sub() Close()
        ShowTotal()
    End Sub

    ''' <summary>Enter adds the credit of the ticket of the barcode typed.</summary>
    Private Sub txtBarCode_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode <> Keys.Enter Then Return
        ' Suppressing the key press keeps Enter from going on to the text box.
        e.SuppressKeyPress = True
        Dim barCode As String = txtBarCode.Text.Trim()
        Dim detail As GDetailCredit = Nothing
        Dim message As String = ""
        If barCode = "" Then Return
        ' The checks run in order: the ticket limit, then a barcode already given in this window,
        ' then the database. The database check also refuses tickets credited earlier and may ask
        ' the cashier about the wait.
        If m_MaxTickets > 0 AndAlso Details.Count >= m_MaxTickets Then
            MsgBox("No more than " & m_MaxTickets & " tickets.", MsgBoxStyle.Exclamation, Text)
        ElseIf Details.Any(Function(d) d.BarCode = barCode) Then
            MsgBox("The ticket " & barCode & " is already given.", MsgBoxStyle.Exclamation, Text)
        ElseIf Not m_Component.FindTicketCredit(m_CompanyCode, barCode, m_Model, m_OperationDate, detail, message) Then
            ' The message tells why the ticket was refused.
            If message <> "" Then MsgBox(message, MsgBoxStyle.Exclamation, Text)
        Else
            Details.Add(detail)
            ' Each line shows the barcode, the credit of its unused minutes and the avoir it
            ' gives.
            lstCredits.Items.Add(detail.BarCode & "   " & Amount(detail.Credit) & "   -> " & Amount(detail.Avoir))
            ShowTotal()
        End If
        ' The box is emptied after each barcode, whether it was taken or refused, so the next scan
        ' starts clean.
        txtBarCode.Text = ""
    End Sub

    Private Shared Function Amount(ByVal Value As Double) As String
        Return New GData.GDGlobal().GD.MainCurrency.FormatCurr(Value)
    End Function

    Private Sub ShowTotal()
        ' The total adds the avoirs, not the credits: avoirs of 3.50 and 2.25 show 5.75. Called
        ' from the constructor, it also leaves OK disabled until a ticket is given.
        lblTotal.Text = "Credit: " & Amount(Details.Sum(Function(d) d.Avoir))
        cmdOK.Enabled = Details.Count > 0
    End Sub
End Class
