''' <summary>Shows rows of the access control (passages of a card) in a read-only grid.</summary>
Friend Class frmList
    Inherits Form

    ''' <summary>
    ''' Rows is bound as it stands to a read-only grid, whatever its columns. Close and Esc both
    ''' close the window.
    ''' </summary>
    Public Sub New(ByVal Title As String, ByVal Rows As DataTable)
        Text = Title
        ClientSize = New Drawing.Size(560, 320)
        StartPosition = FormStartPosition.CenterScreen
        MinimizeBox = False
        Dim grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .DataSource = Rows}
        Dim cmdClose As New Button With {.Text = "Close", .Dock = DockStyle.Bottom}
        AddHandler cmdClose.Click, Sub() Close()
        Controls.Add(grid)
        Controls.Add(cmdClose)
        CancelButton = cmdClose
    End Sub
End Class
