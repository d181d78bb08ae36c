' A modal dialog that gathers a SQL Server name, a database name and a script path, and then
' either creates the database from the script or only checks that the database exists, depending
' on Mode. ShowMe keeps the caller's GB objects in fields, marks the run as canceled, fills the
' controls and blocks in ShowDialog. Every edit goes through UpdateContext, which enables the
' Create button only while the required fields are not blank. Canceled is cleared only after a
' successful Create, and the Closed handler always writes the final server and database texts back
' into the caller's objects.
Option Strict Off
Option Explicit On
Friend Class frmDBCreate
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keys for messages of type ETypeSQLServer; the first member is 1 and the rest follow in
    ''' order.
    ''' </summary>
    Private Enum EfrmSQLServer
		ETitleCreationEnabled = 1
		ElblScriptPath
		ElblDatabaseName
		ElblDBSQLServerName
		ETitleCreationDisabled
		EmsgDatabaseExist
	End Enum


    Private CompanyCode As GBasic.GBString
    Private AllowParam As Boolean
	''' <summary>
	''' This is the caller's object, so setting its Value reports the outcome back to the caller.
	''' </summary>
	Private Canceled As GBasic.GBBoolean
	Private SQLServerName As GBasic.GBString
    Private DatabaseName As GBasic.GBString
    Private DBFilename As String
	''' <summary>
	''' Mode sets the window title and decides whether Create builds the database or only checks
	''' that it exists.
	''' </summary>
	Private Mode As GDeclaration.EDBCreateMode
    ''' <summary>
    ''' Connect is called only for EJAdmin, so for any other job type every connection attempt in
    ''' this form stays False.
    ''' </summary>
    Private JobType As GBasic.GDeclaration.EDBJob
    ''' <summary>
    ''' Makes sure the available servers are listed only once, on the first drop-down.
    ''' </summary>
    Private _cmbDBSQLServerNameLoaded As Boolean = False

	''' <summary>
	''' Mode must be stored before LoadMessage runs, because the title depends on it.
	''' </summary>
	Public Sub ShowMe(ByRef pCompanyCode As GBasic.GBString, ByRef pAllowParam As Boolean, ByRef ScriptName As String, ByRef pDatabaseName As GBasic.GBString, ByVal pDBFilename As String, ByRef pSQLServerName As GBasic.GBString, ByRef pMode As GDeclaration.EDBCreateMode, ByVal Job As GBasic.GDeclaration.EDBJob, ByRef pcanceled As GBasic.GBBoolean)
		CompanyCode = pCompanyCode
		Canceled = pcanceled
		SQLServerName = pSQLServerName
		DatabaseName = pDatabaseName
		DBFilename = pDBFilename
		Mode = pMode
        JobType = Job

		LoadMessage()

		' Defaults to canceled, so closing through Cancel or the window frame reports a cancel.
		Canceled.Value = True

		AllowParam = pAllowParam
		' IIf evaluates both of its arguments, so GetScriptPath also runs for an empty ScriptName,
		' though its result is then discarded.
		txtScriptPath.Text = IIf(ScriptName = "", "", GBasic.GSQLServer.GetScriptPath(ScriptName))

		txtDatabaseName.Text = DatabaseName.Value
		cmbDBSQLServerName.Text = SQLServerName.Value

		UpdateContext()
        ' Blocks until the form closes; by then the Closed handler has written the edited names
        ' into the caller's objects.
        ShowDialog()
    End Sub

    Public Sub LoadMessage()
        ' In EDBCAskParam mode the title uses the ETitleCreationDisabled message; every other mode
        ' uses ETitleCreationEnabled.
        Me.Text = GGlobal.MMessage.FindMessage(GGDeclaration.EMesType.ETypeSQLServer, CInt(IIf(Mode = GDeclaration.EDBCreateMode.EDBCAskParam, EfrmSQLServer.ETitleCreationDisabled, EfrmSQLServer.ETitleCreationEnabled)))

        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EcmdCancel)
        cmdCreate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EcmdCreate)

        lblScriptPath.Text = GGlobal.MMessage.FindMessage(GGDeclaration.EMesType.ETypeSQLServer, EfrmSQLServer.ElblScriptPath)
        lblDatabaseName.Text = GGlobal.MMessage.FindMessage(GGDeclaration.EMesType.ETypeSQLServer, EfrmSQLServer.ElblDatabaseName)
        lblDBSQLServerName.Text = GGlobal.MMessage.FindMessage(GGDeclaration.EMesType.ETypeSQLServer, EfrmSQLServer.ElblDBSQLServerName)
    End Sub

    ''' <summary>
    ''' Listing the network's servers can be slow, so it is put off until the user first opens the
    ''' list.
    ''' </summary>
    Private Sub cmbDBSQLServerName_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDBSQLServerName.DropDown
        If Not _cmbDBSQLServerNameLoaded Then
            Me.Cursor = Cursors.WaitCursor
            LoadcmbDBSQLServerName()
            Me.Cursor = Cursors.Default
            _cmbDBSQLServerNameLoaded = True
        End If
    End Sub

    Private Sub cmbDBSQLServerName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDBSQLServerName.TextChanged
        Dim tlcText As String
        tlcText = cmbDBSQLServerName.Text
        ' A leading "." stands for the local machine and is replaced by its name, for example
        ' ".\INST" becomes "<computer name>\INST". The caret is then moved to the end so typing
        ' can go on.
        If tlcText.StartsWith(".") Then
            cmbDBSQLServerName.Text = UpgradeSupport.GBasicGBGlobal_definst.GB.FSystem.GetComputerName() + tlcText.Substring(1)
            cmbDBSQLServerName.SelectionStart = cmbDBSQLServerName.Text.Length
            cmbDBSQLServerName.SelectionLength = 0
        End If
        UpdateContext()
    End Sub

    Private Sub cmbDBSQLServerName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDBSQLServerName.SelectedIndexChanged
        UpdateContext()
    End Sub

    Private Sub txtDatabaseName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDatabaseName.TextChanged
        UpdateContext()
    End Sub

    Private Sub txtScriptPath_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtScriptPath.TextChanged
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Connects to the chosen server and offers its databases in a single-choice picker. If the
    ''' connection fails, the error held in GB.Error is shown instead.
    ''' </summary>
    Private Sub cmdDatabaseName_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDatabaseName.Click
        Dim tlcSQL As New GBasic.GSQLServer
        Dim tlcFoundServer As Boolean

        Me.Cursor = Cursors.WaitCursor
        Select Case JobType
            Case GBasic.GDeclaration.EDBJob.EJAdmin
                tlcFoundServer = tlcSQL.Connect(cmbDBSQLServerName.Text, UpgradeSupport.GBasicGBGlobal_definst.GB.UserName, UpgradeSupport.GBasicGBGlobal_definst.GB.Password)
        End Select
        If tlcFoundServer Then
            Dim tlccaption As String
            Dim tlcTitle As String
            Dim tlcRes() As Object
            tlccaption = GGlobal.MMessage.FindMessage(GGDeclaration.EMesType.ETypeMsgSQLServer, GGDeclaration.EMsgSQLServer.ECaptionDatabasesFound)
            tlcTitle = GGlobal.MMessage.FindMessage(GGDeclaration.EMesType.ETypeMsgSQLServer, GGDeclaration.EMsgSQLServer.ELblAvailableDBServers)
            tlcTitle = UpgradeSupport.GBasicGBGlobal_definst.GB.ReplaceAllSubString(tlcTitle, "%server", cmbDBSQLServerName.Text) + " :"
            tlcRes = UpgradeSupport.GUIGUIGlobal_definst.GU.AskItems(tlcSQL.GetDatabaseNames(), Nothing, tlccaption, tlcTitle, SelectionMode.One, False, True, Me.Icon)
            ' An empty result means nothing was picked, and the database name is left unchanged.
            If tlcRes.Length > 0 Then
                ' Setting the text raises TextChanged, which revalidates the form.
                txtDatabaseName.Text = tlcRes(0).ToString
            End If
            tlcSQL.Disconnect()
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
        If Not tlcFoundServer Then
            GUI.GErrorMessage.Display(UpgradeSupport.GBasicGBGlobal_definst.GB.Error, True, "", "", Nothing)
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

    Private Sub cmdScriptPath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdScriptPath.Click

        Dim tlcOpenFileDialog As New OpenFileDialog
        tlcOpenFileDialog.InitialDirectory = GBasic.GSQLServer.GetScriptPath("")
        ' Only .jpa script files can be picked, starting in the default script folder.
        tlcOpenFileDialog.Filter = "Script (*.jpa)|*.jpa"
        tlcOpenFileDialog.ShowReadOnly = False
        tlcOpenFileDialog.CheckFileExists = True
        tlcOpenFileDialog.CheckPathExists = True
        If tlcOpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtScriptPath.Text = tlcOpenFileDialog.FileName
            tlcOpenFileDialog = Nothing
            UpdateContext()
        End If

    End Sub


    ''' <summary>
    ''' In EDBCCreate mode the work is left to CreateDB. In EDBCAskParam mode it only connects and
    ''' checks that the database exists, filling GB.Error with EMsgDatabaseNotExist when it does
    ''' not.
    ''' </summary>
    Private Sub cmdCreate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCreate.Click
        Dim tlcSQL As New GBasic.GSQLServer

        Dim tlcSuccess As Boolean
        ' Starts as True, so a Mode matched by neither case counts as success.
        tlcSuccess = True

        ' Repaints the form before the possibly long server work begins.
        Me.Refresh()

        Me.Cursor = Cursors.WaitCursor
        LogFile.LogSection("SQL database creation: Start")
        Select Case Mode
            Case GDeclaration.EDBCreateMode.EDBCCreate

                tlcSuccess = CreateDB()

            Case GDeclaration.EDBCreateMode.EDBCAskParam
                Select Case JobType
                    Case GBasic.GDeclaration.EDBJob.EJAdmin
                        tlcSuccess = tlcSQL.Connect(cmbDBSQLServerName.Text, UpgradeSupport.GBasicGBGlobal_definst.GB.UserName, UpgradeSupport.GBasicGBGlobal_definst.GB.Password)
                End Select
                LogFile.LogStatus(GBasicCS.TraceLevel.tlTraceLevel3, String.Format("Connect to server [{0}]", cmbDBSQLServerName.Text), tlcSuccess)

                If tlcSuccess Then
                    tlcSuccess = tlcSQL.IsExistDatabase(txtDatabaseName.Text)
                    If Not tlcSuccess Then
                        UpgradeSupport.GBasicGBGlobal_definst.GB.Error.Init(GGlobal.MMessage, CInt(GGDeclaration.EMesType.ETypeMsgSQLServer), CInt(GGDeclaration.EMsgSQLServer.EMsgDatabaseNotExist), GBasic.GDeclaration.EErrorLevel.ENoError, "", "", txtDatabaseName.Text, "", 0, "")
                    End If
                    tlcSQL.Disconnect()
                End If

        End Select
        Me.Cursor = Cursors.Default

        LogFile.LogSection("SQL database creation: End")

        ' On failure the dialog stays open and shows the error, so the user can correct the
        ' entries and try again.
        If Not tlcSuccess Then
            GUI.GErrorMessage.Display(UpgradeSupport.GBasicGBGlobal_definst.GB.Error, True, "", "", Nothing)
        Else
            ' Canceled is cleared only on this path; every other way of closing leaves it True.
            Canceled.Value = False
            Me.Close()
            ' Only creation gets a confirmation message; a successful check closes without one.
            If Mode = GDeclaration.EDBCreateMode.EDBCCreate Then
                MsgBox(GGlobal.MMessage.FindMessage(GGDeclaration.EMesType.ETypeMsgSQLServer, GGDeclaration.EMsgSQLServer.EMsgCreateDatabaseOk), MsgBoxStyle.Information, Me.Text)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True without running the script when the database already exists, after telling the
    ''' user. Otherwise it returns the combined result of connecting and CreateDatabase, which gets
    ''' the name, the script path and DBFilename. Disconnect is called on every path, including a
    ''' failed connection.
    ''' </summary>
    Private Function CreateDB() As Boolean
        Dim tlcErrorMessage As New GUI.GErrorMessage
        Dim tlcFoundServer As Boolean
        Dim tlcSQL As New GBasic.GSQLServer

        LogFile.LogChapter("Create SQL database")

        Select Case JobType
            Case GBasic.GDeclaration.EDBJob.EJAdmin
                tlcFoundServer = tlcSQL.Connect(cmbDBSQLServerName.Text, UpgradeSupport.GBasicGBGlobal_definst.GB.UserName, UpgradeSupport.GBasicGBGlobal_definst.GB.Password)
        End Select
        LogFile.LogStatus(GBasicCS.TraceLevel.tlTraceLevel3, String.Format("Connect to server [{0}]", cmbDBSQLServerName.Text), tlcFoundServer)
        If tlcFoundServer Then
            If tlcSQL.IsExistDatabase(txtDatabaseName.Text) Then
                MsgBox(GGlobal.MMessage.FindMessage(GGDeclaration.EMesType.ETypeSQLServer, EfrmSQLServer.EmsgDatabaseExist), MsgBoxStyle.Information, Me.Text)
                tlcSQL.Disconnect()
                CreateDB = True
                Exit Function
            End If
        End If


        If tlcFoundServer Then
            tlcFoundServer = tlcSQL.CreateDatabase(txtDatabaseName.Text, txtScriptPath.Text, DBFilename)
            LogFile.LogStatus(GBasicCS.TraceLevel.tlTraceLevel3, String.Format("Database creation finished [{0}]", txtDatabaseName.Text), tlcFoundServer)
        End If
        tlcSQL.Disconnect()
        CreateDB = tlcFoundServer
    End Function


    ''' <summary>
    ''' Runs on every close, including Cancel, so the caller always gets the last typed names. It
    ''' then drops the references to the caller's objects.
    ''' </summary>
    Private Sub frmDBCreate_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        SQLServerName.Value = cmbDBSQLServerName.Text
        DatabaseName.Value = txtDatabaseName.Text
        Canceled = Nothing
        CompanyCode = Nothing
        SQLServerName = Nothing
        DatabaseName = Nothing
    End Sub


    Private Sub LoadcmbDBSQLServerName()
        ' Clears the list first so the combo holds only the current result of the lookup.
        cmbDBSQLServerName.Items.Clear()
        Dim tlcFoundServer As String
        For Each tlcFoundServer In GBasic.GSQLServer.GetAvailableServerNames()
            cmbDBSQLServerName.Items.Add(tlcFoundServer)
        Next
    End Sub

    ''' <summary>
    ''' AllowParam decides whether the database name and script path can be edited, while the server
    ''' combo is always editable. Create is enabled only when every required field is not blank.
    ''' </summary>
    Private Sub UpdateContext()
        Dim tlcValid As Boolean

        UpgradeSupport.GUIGUIGlobal_definst.GU.SetEnabled(txtDatabaseName, AllowParam)
        UpgradeSupport.GUIGUIGlobal_definst.GU.SetEnabled(txtScriptPath, AllowParam)
        cmdScriptPath.Enabled = AllowParam
        ' Looking up databases needs a server name, even when the fields may be edited.
        cmdDatabaseName.Enabled = AllowParam And (Trim(cmbDBSQLServerName.Text) <> "")

        tlcValid = True
        ' And does not short-circuit, so every IsFieldValid call runs, with its label, even after
        ' an earlier field has failed.
        tlcValid = tlcValid And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(cmbDBSQLServerName.Text) <> "", lblDBSQLServerName)

        tlcValid = tlcValid And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(txtDatabaseName.Text) <> "", lblDatabaseName)

        ' The script path is required only outside EDBCAskParam and when AllowParam is False. For
        ' example, EDBCCreate with AllowParam True does not require it.
        If Mode <> GDeclaration.EDBCreateMode.EDBCAskParam And Not AllowParam Then
            tlcValid = tlcValid And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(txtScriptPath.Text) <> "", lblScriptPath)
        End If
        cmdCreate.Enabled = tlcValid
    End Sub

    Private Sub frmDBCreate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stops the window from shrinking below its designed size.
        Me.MinimumSize = Me.Size
    End Sub
End Class
