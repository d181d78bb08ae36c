''' <summary>A firmware that a device can take.</summary>
Public Class FirmwareUpdate
    Public Property Version As String
    Public Property FileName As String
End Class

''' <summary>
''' UpdateFirmwares casts each paired driver to this interface, so any driver given an update must
''' implement it.
''' </summary>
Public Interface IFirmwareUpdatable
    ''' <summary>The firmwares newer than the device's; none gives an empty array.</summary>
    Function QueryFirmwareUpdates() As FirmwareUpdate()
    Function UpdateFirmware(ByVal Update As FirmwareUpdate) As Boolean
End Interface

''' <summary>
''' Pairs a driver with one of its firmwares, so the dialog can name the printer and the right
''' driver installs the right firmware.
''' </summary>
Public Class FirmwareUpdateWithDevice
    Public ReadOnly Property Device As GPrinterDriver
    Public ReadOnly Property Update As FirmwareUpdate

    Public Sub New(ByVal Device As GPrinterDriver, ByVal Update As FirmwareUpdate)
        Me.Device = Device
        Me.Update = Update
    End Sub
End Class

''' <summary>Lists the firmware updates and installs them.</summary>
Public Class frmFirmwareUpdate
    Inherits Form

    Private ReadOnly lstUpdates As New ListBox With {.Dock = DockStyle.Fill}

    ''' <summary>
    ''' Private, so only UpdateFirmwares builds the dialog; each update shows as one line, such as a
    ''' printer name followed by ": firmware" and the version.
    ''' </summary>
    Private Sub New(ByVal Updates() As FirmwareUpdateWithDevice)
        Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
        Dim cmdCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        ' Only this button's OK result lets UpdateFirmwares go on; Cancel or closing the window
        ' returns False before anything is installed.
        Dim cmdUpdate As New Button With {.Text = "Update", .DialogResult = DialogResult.OK}
        For Each u As FirmwareUpdateWithDevice In Updates
            lstUpdates.Items.Add(u.Device.Printer.PrinterName & ": firmware " & u.Update.Version)
        Next
        pnlButtons.Controls.AddRange(New Control() {cmdCancel, cmdUpdate})
        Controls.Add(lstUpdates)
        Controls.Add(pnlButtons)
        AcceptButton = cmdUpdate
        CancelButton = cmdCancel
        Text = "Firmware update"
        StartPosition = FormStartPosition.CenterScreen
    End Sub

    ''' <summary>
    ''' Installs the updates, after the user agrees unless Automatic; True when every one
    ''' succeeded.
    ''' </summary>
    Public Shared Function UpdateFirmwares(ByVal Updates() As FirmwareUpdateWithDevice, ByVal Automatic As Boolean) As Boolean
        If Not Automatic Then
            Using form As New frmFirmwareUpdate(Updates)
                If form.ShowDialog() <> DialogResult.OK Then Return False
            End Using
        End If
        ' Starts True, so an empty array installs nothing and returns True.
        Dim ok As Boolean = True
        For Each u As FirmwareUpdateWithDevice In Updates
            ' A driver that does not implement IFirmwareUpdatable makes DirectCast throw.
            Dim done As Boolean = DirectCast(u.Device, IFirmwareUpdatable).UpdateFirmware(u.Update)
            GGDevice.TracePrintEngine.Print(GBasicCS.TraceLevel.INFORMATION, "Firmware {0} on {1}: {2}", u.Update.Version, u.Device.Printer.PrinterName, If(done, "updated", "failed"))
            ' Done is computed before AndAlso, so a failure never skips the later updates: results
            ' True, False, True run all three and return False.
            ok = ok AndAlso done
        Next
        Return ok
    End Function
End Class
