Imports GGCardSystem

''' <summary>The list of card systems to pick one from.</summary>
Friend Class frmChooseCardSystem
    Inherits Form

    ''' <summary>
    ''' The items are the GCardSystem objects themselves, so Chosen can cast the selection back.
    ''' Each row shows the text of its object's ToString.
    ''' </summary>
    Private ReadOnly lstCardSystems As New ListBox With {.Dock = DockStyle.Fill}

    Public ReadOnly Property Chosen As GCardSystem
        Get
            ' This gives Nothing when no row is selected. ChooseCardSystem passes it on as the
            ' chosen card system.
            Return DirectCast(lstCardSystems.SelectedItem, GCardSystem)
        End Get
    End Property

    Public Sub New(ByVal CardSystems As List(Of GCardSystem), ByVal DefaultSystem As GCardSystem)
        Text = "Card system"
        ClientSize = New Drawing.Size(320, 200)
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        lstCardSystems.Items.AddRange(CardSystems.ToArray())
        ' Preselects the default system, or else the first one, so OK picks a system even if the
        ' user clicks nothing. CardSystems must not be empty, and ChooseCardSystem opens this form
        ' only with at least two systems.
        lstCardSystems.SelectedItem = If(DefaultSystem, CardSystems(0))
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
        Dim cmdCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim cmdOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        ' Setting DialogResult closes the modal form as if OK were clicked, choosing the row
        ' double-clicked.
        AddHandler lstCardSystems.DoubleClick, Sub() DialogResult = DialogResult.OK
        buttons.Controls.AddRange({cmdCancel, cmdOK})
        Controls.Add(lstCardSystems)
        ' The buttons are added last, so they dock to the bottom first and the list fills the
        ' rest.
        Controls.Add(buttons)
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub
End Class
