''' <summary>Asks the serial number of the card to allocate, under the lines to show.</summary>
Friend Class frmAllocateCard
    Inherits Form

    ''' <summary>
    ''' A field rather than a local, so that SerialNumber can still read what was typed after
    ''' ShowDialog has returned and until the form is disposed.
    ''' </summary>
    Private ReadOnly txtSerialNumber As New TextBox With {.Dock = DockStyle.Top}

    Public ReadOnly Property SerialNumber As String
        Get
            ' Trimmed, so a number of only spaces reads "", and ShowAllocateCard then returns
            ' False even after OK.
            Return txtSerialNumber.Text.Trim()
        End Get
    End Property

    Public Sub New(ByVal Title As String, ByVal Lines As List(Of String))
        Text = Title
        ClientSize = New Drawing.Size(360, 160)
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        Dim lblInfo As New Label With {.Dock = DockStyle.Fill, .Text = String.Join(vbCrLf, Lines)}
        Dim lblSerialNumber As New Label With {.Dock = DockStyle.Top, .Text = "Serial number", .AutoSize = True}
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
        Dim cmdCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim cmdOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        buttons.Controls.AddRange({cmdCancel, cmdOK})
        ' Docking is laid out from the last control added to the first, so the order of these Add
        ' calls sets the layout, and lblInfo, added first, fills what the others leave.
        Controls.Add(lblInfo)
        Controls.Add(txtSerialNumber)
        Controls.Add(lblSerialNumber)
        Controls.Add(buttons)
        ' Enter confirms with OK and Esc cancels, because the buttons' DialogResult closes the
        ' dialog.
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub
End Class
