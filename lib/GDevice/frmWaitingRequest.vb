''' <summary>Shows which support the print task waits for, on which printer, with a Cancel button.</summary>
Friend Class frmWaitingRequest
    Inherits Form

    ''' <summary>
    ''' Set only by the Cancel button, which leaves the window open; it stays False until that
    ''' button is clicked.
    ''' </summary>
    Public Property Canceled As Boolean

    Public Sub New(ByVal SupportLabel As String, ByVal PrinterName As String, ByVal LocalPrinterCode As Short)
        Dim lblWaiting As New Label With {.Dock = DockStyle.Fill, .TextAlign = Drawing.ContentAlignment.MiddleCenter,
            .Text = SupportLabel & vbCrLf & LocalPrinterCode & " - " & PrinterName}
        Dim cmdCancel As New Button With {.Text = "Cancel", .Dock = DockStyle.Bottom}
        AddHandler cmdCancel.Click, Sub() Canceled = True
        Controls.Add(lblWaiting)
        ' Added after the Fill label, the Bottom button is docked first, so the label fills only
        ' the space above it.
        Controls.Add(cmdCancel)
        ClientSize = New Drawing.Size(320, 120)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ControlBox = False
        Text = PrinterName
    End Sub
End Class
