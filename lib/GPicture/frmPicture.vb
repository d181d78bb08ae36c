Imports System.Drawing.Imaging

''' <summary>
''' The photo window: Take takes a photo with the camera and shows it (a new Take replaces it), OK
''' saves it and closes, Without photo closes with no photo for this ticket and the next ones
''' (not offered when the photo is obligatory), Cancel gives up the ticket.
''' </summary>
Friend Class frmPicture
    Inherits Form

    ''' <summary>
    ''' The camera is the one opened by GGPicture and handed in; this window never closes or
    ''' disposes it.
    ''' </summary>
    Private ReadOnly m_Camera As Camera.CameraDevice
    Private ReadOnly m_Path As String
    Private ReadOnly picPhoto As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom, .BorderStyle = BorderStyle.FixedSingle, .BackColor = Color.Black}
    Private ReadOnly lblInfo As New Label With {.Dock = DockStyle.Top, .Height = 44, .TextAlign = ContentAlignment.MiddleLeft}
    Private ReadOnly cmdTake As New Button With {.Text = "&Take", .Width = 110}
    ''' <summary>
    ''' OK stays disabled until a Take succeeds, so cmdOK_Click never saves from an empty picture
    ''' box.
    ''' </summary>
    Private ReadOnly cmdOK As New Button With {.Width = 110, .Enabled = False}
    Private ReadOnly cmdWithout As New Button With {.Text = "&Without photo", .Width = 110}
    Private ReadOnly cmdCancel As New Button With {.Width = 110}

    ''' <summary>How the window was left; Cancel until a button says otherwise.</summary>
    Public Property Result As GDeclaration.EGPShowResult = GDeclaration.EGPShowResult.EGPRCancel

    Public Sub New(ByVal Camera As Camera.CameraDevice, ByVal Title As String, ByVal PrinterName As String, ByVal Obligatory As Boolean, ByVal Path As String)
        m_Camera = Camera
        m_Path = Path
        Dim translator As GUI.GTranslator = New GUI.GUIGlobal().GU.Translator
        cmdOK.Text = translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDGlobalOK)
        cmdCancel.Text = translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDGlobalCancel)
        ' With Without photo hidden, an obligatory photo leaves only OK after a Take, or Cancel.
        cmdWithout.Visible = Not Obligatory
        Text = Title
        lblInfo.Text = "Photo to take: the newest image in " & Camera.InFolder & If(PrinterName = "", "", vbCrLf & "Printed by: " & PrinterName)

        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 40, .FlowDirection = FlowDirection.RightToLeft}
        ' With right-to-left flow the first control added sits rightmost, so the buttons read
        ' Take, OK, Without photo, Cancel from left to right.
        buttons.Controls.AddRange({cmdCancel, cmdWithout, cmdOK, cmdTake})
        ' Docking is laid out from the last control added, so the buttons take the bottom first,
        ' the label the top, and the photo fills what is left.
        Controls.Add(picPhoto)
        Controls.Add(lblInfo)
        Controls.Add(buttons)
        ClientSize = New Size(500, 440)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        AcceptButton = cmdOK
        ' Escape clicks Cancel; closing with the title bar's box also leaves Result at its
        ' default, Cancel.
        CancelButton = cmdCancel
        AddHandler cmdTake.Click, AddressOf cmdTake_Click
        AddHandler cmdOK.Click, AddressOf cmdOK_Click
        AddHandler cmdWithout.Click, Sub() CloseWith(GDeclaration.EGPShowResult.EGPRAllMoreInfo)
        AddHandler cmdCancel.Click, Sub() CloseWith(GDeclaration.EGPShowResult.EGPRCancel)
    End Sub

    Private Sub cmdTake_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim photo As Image = Nothing
        ' On failure the photo already shown and the state of OK are kept.
        If Not m_Camera.TakePhoto(photo) Then
            MsgBox("No photo: drop an image into " & m_Camera.InFolder, MsgBoxStyle.Exclamation, Text)
            Return
        End If
        ' Frees the earlier photo before the new one replaces it.
        If picPhoto.Image IsNot Nothing Then picPhoto.Image.Dispose()
        picPhoto.Image = photo
        cmdOK.Enabled = True
    End Sub

    ''' <summary>Saves the photo taken as a JPEG file and closes.</summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Any failure to make the folder or write the file shows the message and keeps the window
        ' open, so the user can retry or cancel.
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(m_Path))
            picPhoto.Image.Save(m_Path, ImageFormat.Jpeg)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & m_Path, MsgBoxStyle.Exclamation, Text)
            Return
        End Try
        CloseWith(GDeclaration.EGPShowResult.EGPRFinish)
    End Sub

    Private Sub CloseWith(ByVal Result As GDeclaration.EGPShowResult)
        ' Me is needed here because the parameter hides the property of the same name.
        Me.Result = Result
        Close()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The picture box does not free its image, so the last photo is freed here.
        If disposing AndAlso picPhoto.Image IsNot Nothing Then picPhoto.Image.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
