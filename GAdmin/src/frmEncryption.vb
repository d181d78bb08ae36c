' Windows form that lets the user pick a .jpa file, show its text, and encrypt or decrypt it into
' a temporary file that is then shown in its place. The displayed file can be copied elsewhere
' with Save As. lastOperation records the last successful step, and UpdateContext turns it into
' button states, so Encrypt and Decrypt are offered only right after a plain load. The temporary
' path is fixed when the form loads and is deleted when it closes.
Option Strict Off
Option Explicit On

Imports System
Imports System.Text
Imports System.IO
Imports GBasic
Friend Class frmEncryption
    Inherits System.Windows.Forms.Form

    ' ---------------------------------------------------------------------
    ' -                           PRIVATE TYPES                           -
    ' ---------------------------------------------------------------------

    Private Enum EFileOperation
        ''' <summary>
        ''' Only EFOLoad enables Encrypt and Decrypt in UpdateContext; the other three values
        ''' disable both.
        ''' </summary>
        EFONone = 0
        EFOLoad = 1
        EFOEncrypt = 2
        EFODecrypt = 3
    End Enum

    ''' <summary>
    ''' Each value is a message index passed with group 11 to MMessage.FindMessage in LoadMessage.
    ''' </summary>
    Private Enum EfrmCrypt
        ETitle = 0
        EcmdEncrypt = 1
        EcmdDecrypt = 2
        ElblCodingType = 3
    End Enum

    ' ---------------------------------------------------------------------
    ' -                          PRIVATE MEMBERS                          -
    ' ---------------------------------------------------------------------

    Private lastOperation As EFileOperation
    ''' <summary>
    ''' Path of the file whose text is in txtFile; it is the source Save As copies, and after a
    ''' transform it is the temporary file.
    ''' </summary>
    Private filePathDisplayed As String
    ''' <summary>
    ''' One output path serves both encryption and decryption, so each run writes to the same file.
    ''' </summary>
    Private tmpFilePath As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ' ---------------------------------------------------------------------
    ' -                           PRIVATE METHODS                         -
    ' ---------------------------------------------------------------------

    Private Sub LoadMessage()
        Me.Text = MMessage.FindMessage(11, EfrmCrypt.ETitle)
        cmdCancel.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.egguidgmCancel)
        cmdSaveAs.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.egguidgmSaveAs) & "..."
        cmdLoadFile.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.egguidgmLoadFile)
        cmdEncrypt.Text = MMessage.FindMessage(11, EfrmCrypt.EcmdEncrypt)
        cmdDecrypt.Text = MMessage.FindMessage(11, EfrmCrypt.EcmdDecrypt)
        lblPath.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.egguidgmPath)
        lblCodingType.Text = MMessage.FindMessage(11, EfrmCrypt.ElblCodingType)
    End Sub

    ' ---------------------------------------------------------------------
    ' -                           EVENT HANDLERS                          -
    ' ---------------------------------------------------------------------

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdEncrypt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEncrypt.Click
        ' The combo index starts at 0 and the coding type is passed one higher, so the single
        ' "jpa" entry at index 0 gives 1.
        Dim cryptor As New GCryptor(cmbCryptorCodingType.SelectedIndex + 1)
        Me.Cursor = Cursors.WaitCursor
        ' On failure, lastOperation and the displayed text stay as they were and only the cursor
        ' is restored.
        If cryptor.EncryptFile(txtPath.Text, tmpFilePath) Then
            ' Set before LoadFile so its UpdateContext disables Encrypt and Decrypt; the user must
            ' load a file again before another transform.
            lastOperation = EFileOperation.EFOEncrypt
            Call LoadFile(tmpFilePath)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmdDecrypt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDecrypt.Click
        Dim cryptor As New GCryptor(cmbCryptorCodingType.SelectedIndex + 1)
        Me.Cursor = Cursors.WaitCursor
        If cryptor.DecryptFile(txtPath.Text, tmpFilePath) Then
            lastOperation = EFileOperation.EFODecrypt
            Call LoadFile(tmpFilePath)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmdLoadFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLoadFile.Click
        Me.Cursor = Cursors.WaitCursor
        ' LoadFile already ran UpdateContext with the previous state, so it is called again once
        ' the new state is set.
        If LoadFile(txtPath.Text) Then
            lastOperation = EFileOperation.EFOLoad
        Else
            ' A failed load disables the transform buttons, since txtFile was cleared.
            lastOperation = EFileOperation.EFONone
        End If
        Call UpdateContext()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmdSaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveAs.Click
        Dim saveFileDialog As New SaveFileDialog

        saveFileDialog.CheckPathExists = True
        saveFileDialog.OverwritePrompt = True
        If (saveFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            ' Copies whichever file is displayed, the original or the transform result; on failure
            ' the GB.Error details are shown.
            If Not GB.CopyFile(filePathDisplayed, saveFileDialog.FileName) Then
                Call GUI.GErrorMessage.Display(GB.Error, True)
            End If
            saveFileDialog = Nothing
        End If
    End Sub

    Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearch.Click
        Dim OpenFileDialog1 As New OpenFileDialog

        ' -- Filtre par initialisation des propriétés
        OpenFileDialog1.InitialDirectory = GB.G7Path & "\MODELDB"
        ' Only .jpa files are listed, starting from the MODELDB folder under G7Path.
        OpenFileDialog1.Filter = "(*.jpa)|*.jpa"
        OpenFileDialog1.ShowReadOnly = False
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.CheckPathExists = True

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            txtPath.Text = OpenFileDialog1.FileName
            ' Picking a new path discards the previous state, so Encrypt and Decrypt stay off
            ' until Load File succeeds.
            lastOperation = EFileOperation.EFONone
            OpenFileDialog1 = Nothing
            Call UpdateContext()
        End If

    End Sub

    Private Sub frmEncryption_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The tick count makes the temporary name differ between sessions; the name has no
        ' extension.
        tmpFilePath = GB.FSystem.GetTempDir() & "\_" & GB.FSystem.GetTickCount()
        cmbCryptorCodingType.Items.Clear()
        cmbCryptorCodingType.Items.Add("jpa")
        ' Selecting index 0 guarantees SelectedIndex + 1 is never 0 in the encrypt and decrypt
        ' handlers.
        cmbCryptorCodingType.SelectedIndex = 0
        Call LoadMessage()
        Call UpdateContext()
    End Sub

    Private Sub UpdateContext()
        ' Save As needs displayed text, and Load File needs a path that is not blank after
        ' trimming.
        cmdSaveAs.Enabled = (txtFile.Text <> "")
        cmdEncrypt.Enabled = (lastOperation = EFileOperation.EFOLoad)
        cmdDecrypt.Enabled = (lastOperation = EFileOperation.EFOLoad)
        cmdLoadFile.Enabled = (Trim(txtPath.Text) <> "")
    End Sub

    ''' <summary>
    ''' Clears txtFile first, so any failure leaves the box empty. It returns False when the file is
    ''' not accessible or the reader cannot open; only the open failure is recorded in GADMI.Error.
    ''' </summary>
    Private Function LoadFile(ByRef path As String) As Boolean
        Dim buffer As String = ""
        Dim sr As StreamReader
        Dim status As Boolean

        txtFile.Text = ""
        status = GB.FileIsAccessible(path, True)
        If status = False Then
            Return False
        End If
        Try
            sr = New StreamReader(path, System.Text.Encoding.Default)
        Catch e As Exception
            GADMI.Error.InitWithString(e.Message, EErrorLevel.ELError, "frmEncryption", "LoadFile", path)
            Return False
        End Try
        While sr.EndOfStream = False
            buffer = sr.ReadLine()
            ' Each line read with Encoding.Default gets CR LF appended, so the text always ends
            ' with a line break, whatever endings the file had.
            txtFile.Text = txtFile.Text & buffer & Chr(13) & Chr(10)
        End While
        ' Set only after a full read, so Save As never points at a file that failed to load.
        filePathDisplayed = path
        Call UpdateContext()
        sr.Close()
        sr.Dispose()
        ' status is True here, because the False case returned earlier.
        Return status
    End Function

    Private Sub frmEncryption_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        Dim AFile As New GBasicFile

        ' Deletes the temporary file on every close, even when no encryption or decryption ever
        ' ran.
        AFile.Path = tmpFilePath
        Call AFile.Delete()
    End Sub

End Class
