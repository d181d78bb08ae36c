' Lets the user view and change where one component's database lives for a company, either as an
' Access file folder or as a SQL Server server and database, along with the client photo folder
' and a backup folder. ShowMe stores the caller's context and looks up the local cash desk, then
' shows the form modally. Load reads the DSN through the configurator component and fills the
' controls. Nearly every handler ends in UpdateContext, which recomputes which buttons are shown
' or enabled from the selected driver type, cash desk type, admin status and the caller's flags.
' Switching to SQL Server through the combo rebuilds the DSN. Moving the Access file disconnects
' all databases, moves the file, repoints the DSN and then reconnects.
Option Strict Off
Option Explicit On

Imports GDeclaration.GGlobal
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmDBConfig
	Inherits System.Windows.Forms.Form

	Private CompanyCode As New GBasic.GBString
	Private Component As GBasic.IDatabaseConfigurator
	''' <summary>
	''' Taken from Component.HasPhotoPath. It shows or hides the photo frame and decides whether
	''' Cancel commits the photo path text.
	''' </summary>
	Private ShowPotoPath As Boolean
	Private AllowChangeAccessLocation As Boolean
	Private CreateMode As GDeclaration.EDBCreateMode
    Private DSN As New GBasic.GDsn
	Private BackupLocation As GBasic.GBString
	''' <summary>
	''' Stays False while Load fills the controls. This keeps the change events raised by that
	''' filling from starting a SQL Server conversion or recomputing the photo path.
	''' </summary>
	Private formLoaded As Boolean
	Private DBTitle As String
	''' <summary>
	''' Holds the Access file path copied from the DSN in LoadData. cmdTransfert_Click sends it as
	''' the transfer source.
	''' </summary>
	Private Access_Db_File As New GBasic.GBasicFile

	''' <summary>
	''' Each value is passed as the second argument of FindMessage(9, ...) to fetch a caption, label
	''' or prompt text.
	''' </summary>
	Private Enum ELabel
		ECaption = 0
		ElblBackupLocation = 1
		ElblDBLocation = 2
		EConfirmMoveAccessDatabase = 3
		EMoveAccessDatabase = 4
		ElblDBType = 5
		ElblDBPhotoPath = 6
		EcmdTransfert = 7
        EExploreAccessPath = 8
        EExplorePhotoPath = 9
        EConfirmChangePhotoPath = 10
        EConfirmChangeDBLocation = 11
		EChooseNoToOverwrite = 12
	End Enum

    ''' <summary>
    ''' Filled by FindMyLocalCashDesk in ShowMe. Whether it is the EMyCashDesk type decides if
    ''' delete and transfer are offered and if files are really moved when a location changes.
    ''' </summary>
    Private CashDesk As New GData.GCashDesk
    ''' <summary>
    ''' The database descriptor given to ShowMe. Load reads it to lock the location controls for
    ''' four descriptors when the current cash desk has a site profile.
    ''' </summary>
    Private _id As GData.GDeclaration.EDatabaseDescriptor

    ''' <summary>
    ''' Call this instead of Show. Load reads Component, CompanyCode, CashDesk and the flags stored
    ''' here, so they must be set before ShowDialog raises Load. ShowDialog blocks until the form
    ''' closes.
    ''' </summary>
    Public Sub ShowMe(ByVal id As GData.GDeclaration.EDatabaseDescriptor, ByVal CompanyCode As GBasic.GBString, ByVal Component As GBasic.IDatabaseConfigurator, ByVal CreateMode As GDeclaration.EDBCreateMode, ByVal AllowChangeAccessLocation As Boolean, ByVal DBTitle As String, ByRef BackupLocation As GBasic.GBString)
        _id = id
        Me.CompanyCode = CompanyCode
        Me.Component = Component
        Me.DBTitle = DBTitle

        Me.ShowPotoPath = Component.HasPhotoPath
        Me.BackupLocation = BackupLocation
        Me.AllowChangeAccessLocation = AllowChangeAccessLocation
        Me.CreateMode = CreateMode

        GDataGDGlobal_definst.GD.FindMyLocalCashDesk(CompanyCode, CashDesk)

        Me.ShowDialog()
    End Sub

	Private Sub chkReCreateDatabase_Click()
		Call UpdateContext()
	End Sub

	Private Sub chkReImportData_Click()
		Call UpdateContext()
	End Sub

	Private Sub cmbDBSQLServerName_Change()
		Call UpdateContext()
	End Sub

	Private Sub cmbDBSQLServerName_Click()
		Call UpdateContext()
	End Sub

	Private Sub cmbDBSQLServerName_Scroll()
		Call UpdateContext()
	End Sub

	''' <summary>
	''' Runs the photo path text through ChangePhotoPath before closing. A path typed by hand is
	''' therefore confirmed and committed even on Cancel. If the text equals the current global
	''' path, nothing happens.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		If ShowPotoPath Then
			Call ChangePhotoPath(txtDBPhotoPath.Text)
		End If
		Me.Close()
	End Sub

	''' <summary>
	''' For Access, the user picks a folder and the file is moved there. For SQL Server, frmDBCreate
	''' opens pre-filled with the current database name, file name and server. When it leaves
	''' IsSavedT False, the DSN is rebuilt from the names the dialog wrote back into DBNameT and
	''' SQLServerNameT, then saved.
	''' </summary>
	Private Sub cmdDBLocation_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDBLocation.Click
		Dim NewPath As String
		Dim Ok As Boolean
		Dim reCreateDatabaseT As New frmDBCreate
		Dim IsSavedT As New GBasic.GBBoolean
		Dim DBNameT As New GBasic.GBString
		Dim SQLServerNameT As New GBasic.GBString

		Ok = True

		Select Case GetcmbDBType()
			Case GBasic.GDeclaration.EDBDriverType.EDBAccess
				NewPath = GUI.GGUI.ShowFolders(GGlobal.MMessage.FindMessage(9, ELabel.EExploreAccessPath), vbNullString)

				' An empty folder result means the browse was cancelled, so the location stays as
				' it is.
				If Not NewPath = "" Then
					Ok = ChangeAccessLocation(NewPath)
					Call UpdateContext()
					cmdDBLocation.Cursor = System.Windows.Forms.Cursors.Default
				End If
			Case GBasic.GDeclaration.EDBDriverType.EDBSQLServer
				DBNameT.Value = Component.SQLServerDBName(CompanyCode.Value)
				Dim SQLServerFileNameT As String = Component.SQLServerFileName(CompanyCode.Value, GBasicGBGlobal_definst.GB.ActiveSeasonCode)
				SQLServerNameT.Value = DSN.SQLServer
				cmdDBLocation.Cursor = System.Windows.Forms.Cursors.WaitCursor
				reCreateDatabaseT.ShowMe(CompanyCode, False, Component.ScriptName, DBNameT, SQLServerFileNameT, SQLServerNameT, CreateMode, Component.JobType, IsSavedT)
				cmdDBLocation.Cursor = System.Windows.Forms.Cursors.Default
				If Not IsSavedT.Value Then
                    Call DSN.InitSQLServer(DSN.Name, SQLServerNameT.Value, DBNameT.Value)
                    Ok = DSN.Update
					Call LoadData()
					Call UpdateContext()
				End If
		End Select

        ' Ok stays True on a cancelled browse and when IsSavedT comes back True. The error box
        ' therefore appears only after a failed move or a failed DSN.Update.
        If Not Ok Then Call GUI.GErrorMessage.Display(GBasicGBGlobal_definst.GB.Error)

	End Sub

	Private Sub cmdDBPhotoPath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDBPhotoPath.Click
		Dim NewPath As String
		Dim OldPath As String

		OldPath = txtDBPhotoPath.Text
		NewPath = GUI.GGUI.ShowFolders(GGlobal.MMessage.FindMessage(9, ELabel.EExplorePhotoPath), vbNullString)

		If Not NewPath = "" Then
			Call ChangePhotoPath(NewPath)
			Call UpdateContext()
		End If

	End Sub

	''' <summary>
	''' Returns the item data of the selected entry, which Load set to 1 or 2. With no selection it
	''' returns 0, which equals neither driver type, so UpdateContext treats the form as not SQL
	''' Server.
	''' </summary>
	Private Function GetcmbDBType() As GBasic.GDeclaration.EDBDriverType
		If cmbDBType.Items.Count > 0 And cmbDBType.SelectedIndex > -1 Then
			GetcmbDBType = VB6.GetItemData(cmbDBType, cmbDBType.SelectedIndex)
		Else
			GetcmbDBType = 0
		End If
	End Function

	''' <summary>
	''' Linear search over item data. If no entry carries Item, the selection stays unchanged.
	''' Setting SelectedIndex raises cmbDBType_SelectedIndexChanged.
	''' </summary>
	Private Sub SelectDBType(ByRef Item As Short)
		Dim t As Integer
		For t = 0 To cmbDBType.Items.Count - 1
			If VB6.GetItemData(cmbDBType, t) = Item Then
				cmbDBType.SelectedIndex = t
				Exit Sub
			End If
		Next t
	End Sub

	''' <summary>
	''' After a Yes, the user must re-enter the password for the session login. Deletion goes ahead
	''' only when it matches the session password, and the same credentials are used to connect to
	''' the server.
	''' </summary>
	Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim Rep As MsgBoxResult
		Dim PasswordT As New GUI.GPassword
		Dim SQLT As New GBasic.GSQLServer
		Dim Ok As Boolean = True

		Rep = GUI.GMessageBox.Display()
		If Rep = MsgBoxResult.Yes Then
			PasswordT.Login = GBasicGBGlobal_definst.GB.UserName
			Call PasswordT.AskWithLogin()

			If Not PasswordT.canceled And PasswordT.Password = GBasicGBGlobal_definst.GB.Password Then
				Call LogFile.LogSection("SQL database deletion: Start")
                Ok = SQLT.Connect(DSN.SQLServer, GBasicGBGlobal_definst.GB.UserName, GBasicGBGlobal_definst.GB.Password)
                Call LogFile.LogStatus(GBasicCS.TraceLevel.TLDebug, String.Format("Connect to server [{0}]", DSN.SQLServer), Ok)

                If Ok Then
                    'Must disconnect all Database.
                    GAdminGlobal_definst.GADM.DisconnectAll()
                    Ok = SQLT.DeleteDatabase(DSN.SQLDatabase)
                    GAdminGlobal_definst.GADM.ConnectAll()
                    Call LogFile.LogStatus(GBasicCS.TraceLevel.TLDebug, String.Format("Delete SQL database [{0}] on server [{1}]", DSN.SQLDatabase, DSN.SQLServer), Ok)
                    If Ok Then
                        Call MsgBox(GGlobal.MMessage.FindMessage(12, EMessage.EDataBaseWasDeleted), MsgBoxStyle.Information, CStr(Me.Text))
                    End If
                End If

                Call LogFile.LogSection("SQL database deletion: End")
			End If

            ' A cancelled or wrong password leaves Ok True, so no error is shown. Only a failed
            ' connect or delete reports GB.Error.
            If Not Ok Then Call GUI.GErrorMessage.Display(GBasicGBGlobal_definst.GB.Error)

		End If
	End Sub

	''' <summary>
	''' Passes the Access file from the last LoadData as source, together with the server and the
	''' component's SQL database name for this company. The wait cursor covers only the modal
	''' transfer dialog.
	''' </summary>
	Private Sub cmdTransfert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTransfert.Click
		Dim frmDBTransfertT As New frmDBTransfert

		cmdTransfert.Cursor = System.Windows.Forms.Cursors.WaitCursor
		Call frmDBTransfertT.ShowMe(False, Component.DataTransfertScriptName, DSN.SQLServer, Component.SQLServerDBName(CompanyCode.Value), Access_Db_File.Path)
		cmdTransfert.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	Private Sub frmDBConfig_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Gives combo entries 0 and 1 the item data 1 and 2, which GetcmbDBType and SelectDBType
		' rely on. The combo must already hold at least two items here.
		Call VB6.SetItemData(cmbDBType, 0, 1)
		Call VB6.SetItemData(cmbDBType, 1, 2)

		txtDBLocation.Text = ""
		txtDBPhotoPath.Text = ""

		' Cleared before LoadData so that SelectDBType and the location text assignment do not
		' trigger conversion or photo path recomputation. It is set to True only after
		' UpdateContext.
		formLoaded = False
		Call LoadData()
		fraDBPotoPath.BackColor = System.Drawing.SystemColors.Control
		fraDBName.BackColor = System.Drawing.SystemColors.Control
		fraBackupLocation.BackColor = System.Drawing.SystemColors.Control
		Panel2.BackColor = System.Drawing.SystemColors.Control

		fraDBPotoPath.Visible = ShowPotoPath
		' The backup folder frame appears only for a SQL Server DSN whose component job type is
		' EBExternal.
		fraBackupLocation.Visible = (Not DSN Is Nothing AndAlso (DSN.Type = GBasic.GDeclaration.EDBDriverType.EDBSQLServer And Component.JobType = GBasic.GDeclaration.EDBJob.EBExternal))
		Call LoadMessage()
		Call UpdateContext()
		formLoaded = True

        ' For these four descriptors, when the current cash desk has a site profile, the type,
        ' location and photo controls are locked after everything else has been set.
        Select Case _id
            Case GData.GDeclaration.EDatabaseDescriptor.TransactionAccount, _
                GData.GDeclaration.EDatabaseDescriptor.ProviderAccount, _
                GData.GDeclaration.EDatabaseDescriptor.Barcode, _
                GData.GDeclaration.EDatabaseDescriptor.Employee

                If GData.GSiteProfile.FindProfileOfCurrentCashDesk() IsNot Nothing Then
                    cmbDBType.Enabled = False
                    cmdDBLocation.Enabled = False
                    cmdDBPhotoPath.Enabled = False
                    txtDBPhotoPath.Enabled = False
                    txtDBLocation.Enabled = False
                End If
        End Select
	End Sub

	''' <summary>
	''' Re-reads the DSN from the component on every call and replaces the field. When GetDSN
	''' returns Nothing, the controls keep their previous text.
	''' </summary>
	Private Sub LoadData()
		Dim TypeT As Short
		DSN = Component.GetDSN(CompanyCode.Value)
		If Not DSN Is Nothing Then
			Select Case DSN.Type
				Case GBasic.GDeclaration.EDBDriverType.EDBAccess
                    TypeT = GBasic.GDeclaration.EDBDriverType.EDBAccess
                    Call SelectDBType(TypeT)
					' For Access the combo stays enabled so the user can still switch to SQL
					' Server. The photo path controls are disabled here, and UpdateContext keeps
					' them disabled while the type is not SQL Server.
					GUIGUIGlobal_definst.GU.SetEnabled(cmbDBType, True)
					Access_Db_File.Path = DSN.AccessDBQ
					txtDBLocation.Text = GBasicGBGlobal_definst.GB.ConcatDirectoryFile(Access_Db_File.GetDirPath, Access_Db_File.GetName)
					txtDBPhotoPath.Text = GGCLientGGCGlobal_definst.GGC.GClientPhotoPath
					lblDBPhotoPath.Enabled = False
					txtDBPhotoPath.Enabled = False
					cmdDBPhotoPath.Enabled = False
				Case GBasic.GDeclaration.EDBDriverType.EDBSQLServer
                    TypeT = GBasic.GDeclaration.EDBDriverType.EDBSQLServer
					Call SelectDBType(TypeT)
					' For SQL Server the combo is disabled, so there is no way back to Access from
					' this form.
					GUIGUIGlobal_definst.GU.SetEnabled(cmbDBType, False)
					txtDBPhotoPath.Text = GGCLientGGCGlobal_definst.GGC.GClientPhotoPath
					' Shown as the server, five spaces, then the database in parentheses. For
					' example, server SRV and database DB give "SRV     (DB)".
					txtDBLocation.Text = DSN.SQLServer & Space(5) & "(" & DSN.SQLDatabase & ")"
			End Select
			txtBackupLocation.Text = BackupLocation.Value
			' Calls GetDSN a second time only to read the DSN name.
			lblDSNName.Text = Component.GetDSN(CompanyCode.Value).Name
		End If
	End Sub

    Private Sub LoadMessage()
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIMessageCancel)
        cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIMessageDelete)
        Me.Text = GGlobal.MMessage.FindMessage(9, ELabel.ECaption) & " - " & DBTitle
        lblDSN.Text = "DSN :"
        lblDBPhotoPath.Text = GGlobal.MMessage.FindMessage(9, ELabel.ElblDBPhotoPath)
        lblDBLocation.Text = GGlobal.MMessage.FindMessage(9, ELabel.ElblDBLocation)
        lblDBType.Text = GGlobal.MMessage.FindMessage(9, ELabel.ElblDBType)
        cmdTransfert.Text = GGlobal.MMessage.FindMessage(9, ELabel.EcmdTransfert)
        lblBackupLocation.Text = GGlobal.MMessage.FindMessage(9, ELabel.ElblBackupLocation)
    End Sub

	''' <summary>
	''' Delete is shown only on the local cash desk for an admin cashier with SQL Server selected.
	''' Transfer is shown on the local cash desk for an EBExternal component but is enabled only for
	''' SQL Server. The location can be edited when the caller allowed it or the type is SQL Server.
	''' </summary>
	Private Sub UpdateContext()
        cmdDelete.Visible = CashDesk.TypeCodeIs(GData.GDeclaration.ECashDeskType.EMyCashDesk) And GGlobal.GADMI.Cashier.IsAdmin And GetcmbDBType = GBasic.GDeclaration.EDBDriverType.EDBSQLServer
        cmdTransfert.Visible = CashDesk.TypeCodeIs(GData.GDeclaration.ECashDeskType.EMyCashDesk) AndAlso Not Component Is Nothing AndAlso Component.JobType = GBasic.GDeclaration.EDBJob.EBExternal
		Call GUIGUIGlobal_definst.GU.SetEnabled(txtDBPhotoPath, GetcmbDBType = GBasic.GDeclaration.EDBDriverType.EDBSQLServer)
		cmdDBPhotoPath.Enabled = GetcmbDBType = GBasic.GDeclaration.EDBDriverType.EDBSQLServer
		cmdTransfert.Enabled = GetcmbDBType = GBasic.GDeclaration.EDBDriverType.EDBSQLServer
		Call GUIGUIGlobal_definst.GU.SetEnabled(txtDBLocation, AllowChangeAccessLocation Or GetcmbDBType = GBasic.GDeclaration.EDBDriverType.EDBSQLServer)
		cmdDBLocation.Enabled = AllowChangeAccessLocation Or GetcmbDBType = GBasic.GDeclaration.EDBDriverType.EDBSQLServer
	End Sub

	''' <summary>
	''' Choosing SQL Server disables the combo at once, and after load it starts the conversion.
	''' Choosing Access only refreshes the button states.
	''' </summary>
	Private Sub cmbDBType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDBType.SelectedIndexChanged
		Select Case GetcmbDBType
            Case GBasic.GDeclaration.EDBDriverType.EDBAccess

            Case GBasic.GDeclaration.EDBDriverType.EDBSQLServer
                Call GUIGUIGlobal_definst.GU.SetEnabled(cmbDBType, False)
                If formLoaded Then
                    Me.Refresh()
                    Call ConvertToSQLServer()
                End If
		End Select
		Call UpdateContext()
	End Sub

	''' <summary>
	''' Opens frmDBCreate. If IsSavedT comes back False, it deletes the old DSN and adds a SQL
	''' Server one under the same name. For GGAccount or GGInvoicing components it also writes the
	''' driver type into that module's config and re-initialises the module for the company.
	''' LoadData always runs afterwards, so the controls show whichever DSN now exists.
	''' </summary>
	Private Sub ConvertToSQLServer()
		Dim IsSavedT As New GBasic.GBBoolean
		Dim DBNameT As New GBasic.GBString
		Dim SQLServerNameT As New GBasic.GBString
		Dim reCreateDatabaseT As New frmDBCreate

		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' DBNameT starts empty and sits in the same dialog argument position that
		' cmdDBLocation_Click uses for the server name. Its returned value becomes the server
		' argument of InitSQLServer and WriteDriverTypeInConfig.
		DBNameT.Value = ""
		SQLServerNameT.Value = Component.SQLServerDBName(CompanyCode.Value)
		Dim SQLServerFileNameT As String = Component.SQLServerFileName(CompanyCode.Value, GBasicGBGlobal_definst.GB.ActiveSeasonCode)
		reCreateDatabaseT.ShowMe(CompanyCode, False, Component.ScriptName, SQLServerNameT, SQLServerFileNameT, DBNameT, CreateMode, Component.JobType, IsSavedT)
		Me.Refresh()
		If Not IsSavedT.Value Then
			' The DSN is deleted and re-added rather than updated, keeping DSN.Name, so its driver
			' type can change.
			Call DSN.Delete()
            Call DSN.InitSQLServer(DSN.Name, DBNameT.Value, Component.SQLServerDBName(CompanyCode.Value))
			Call DSN.AddNew()
			If TypeOf Component Is GAccount.GGAccount Then
                Call GAccountGAGlobal_definst.GA.WriteDriverTypeInConfig(GBasic.GDeclaration.EDBDriverType.EDBSQLServer, DBNameT.Value)
				Call GAccountGAGlobal_definst.GA.Init(CompanyCode)
			ElseIf TypeOf Component Is GInvoicing.GGInvoicing Then
                Call GInvoicingGIGlobal_definst.GI.WriteDriverTypeInConfig(GBasic.GDeclaration.EDBDriverType.EDBSQLServer, DBNameT.Value)
				Call GInvoicingGIGlobal_definst.GI.Init(CompanyCode)
			End If
		End If
		Call LoadData()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Derives the photo folder from the Access file's folder. It strips a trailing "\db" or "\db\"
	''' (any case), or else one trailing backslash, then appends "\Photo\Client". For example, a
	''' file in C:\Data\DB gives C:\Data\Photo\Client. The global path is written directly, without
	''' the confirmation or folder move done in ChangePhotoPath.
	''' </summary>
	Private Sub txtDBLocation_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDBLocation.TextChanged
		Dim NewPath As String
		Dim GBasicFile As New GBasic.GBasicFile

		If GetcmbDBType = GBasic.GDeclaration.EDBDriverType.EDBAccess AndAlso (Not txtDBLocation.Text = "" And formLoaded) Then
			GBasicFile.Path = txtDBLocation.Text
			NewPath = GBasicFile.GetDirPath
			If LCase(Strings.Right(NewPath, 3)) = "\db" Then
				NewPath = Strings.Left(NewPath, Len(NewPath) - 3)
			ElseIf LCase(Strings.Right(NewPath, 4)) = "\db\" Then 
				NewPath = Strings.Left(NewPath, Len(NewPath) - 4)
			ElseIf Strings.Right(NewPath, 1) = "\" Then 
				NewPath = Strings.Left(NewPath, Len(NewPath) - 1)
			End If
			' An empty folder yields an empty photo path rather than "\Photo\Client".
			txtDBPhotoPath.Text = IIf(NewPath = "", "", NewPath & "\Photo\Client").ToString
            GGCLientGGCGlobal_definst.GGC.GClientPhotoPath = txtDBPhotoPath.Text
			Call UpdateContext()
		End If
	End Sub

	Private Sub txtDBPhotoPath_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDBPhotoPath.TextChanged
		Call UpdateContext()
	End Sub

	Private Sub txtDBSQLPassword_Change()
		Call UpdateContext()
	End Sub

	Private Sub txtDBSQLUser_Change()
		Call UpdateContext()
	End Sub
	
	Private Sub txtReSQLDataBaseName_Change()
		Call UpdateContext()
	End Sub

	''' <summary>
	''' Does nothing when the path is unchanged. On the local cash desk it asks for confirmation and
	''' moves the existing photo folder to the new path; answering No leaves everything as it was.
	''' Other cash desks only record the new path. After a failed move, the text box and the global
	''' keep the old path.
	''' </summary>
	Private Sub ChangePhotoPath(ByRef newpath As String)
		Dim GFilesT As New GBasic.GFiles
		Dim PathT As String
		Dim Ok As Boolean

		'MEMO: if newPath is "" then brouse button is canceled
		If newpath = vbNullString Then Exit Sub

		If Not GGCLientGGCGlobal_definst.GGC.GClientPhotoPath = newpath Then
            'MEMO: Must have a copy of db for each cash desk
            'Only the admin for first cash dest can change the PhotoPath and must move the
            'scanned customer folder to the new location
            If CashDesk.TypeCodeIs(GData.GDeclaration.ECashDeskType.EMyCashDesk) Then
                If MsgBox(GGlobal.MMessage.FindMessage(9, ELabel.EConfirmChangePhotoPath), MsgBoxStyle.Question + MsgBoxStyle.YesNo, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(lblDBPhotoPath.Text)) = MsgBoxResult.Yes Then
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                    PathT = GGCLientGGCGlobal_definst.GGC.GClientPhotoPath
                    Ok = GFilesT.Move(PathT, newpath)
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                Else
                    Exit Sub
                End If
            Else
                Ok = True
            End If

			If Ok Then
				txtDBPhotoPath.Text = newpath
				GGCLientGGCGlobal_definst.GGC.GClientPhotoPath = newpath
			End If
		End If
	End Sub

	''' <summary>
	''' Returns False only when the directory creation, file move, copy, delete or DSN update fails.
	''' Cancelling or choosing the folder that already holds the file returns True, so the caller
	''' shows no error.
	''' </summary>
	Private Function ChangeAccessLocation(ByRef newpath As String) As Boolean
		Dim GFilesT As New GBasic.GFiles
		Dim _DBDirectory As String
		Dim DBFileName As String

		Dim Ok As Boolean
        Dim DeleteDB As Boolean
		Dim DBLocationT As New GBasic.GBasicFile
		Dim NewDBLocationT As New GBasic.GBasicFile

        Dim Answer As Microsoft.VisualBasic.MsgBoxResult
        Dim Message As String

        DeleteDB = True
        Ok = True

		NewDBLocationT.Path = DSN.AccessDBQ
		_DBDirectory = NewDBLocationT.GetDirPath
		DBFileName = NewDBLocationT.GetName
        ' NewDBLocationT is the current file from the DSN. DBLocationT is the target: the chosen
        ' folder plus the same file name.
        DBLocationT.Path = GBasicGBGlobal_definst.GB.ConcatDirectoryFile(newpath, DBFileName)

		' Both folders are normalised with a trailing separator and compared without regard to
		' case, so "C:\Db" and "c:\db\" count as the same folder.
		If StrComp(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(newpath, ""), GBasicGBGlobal_definst.GB.ConcatDirectoryFile(_DBDirectory, ""), CompareMethod.Text) = 0 Then
			ChangeAccessLocation = True
			Exit Function
		End If

		' Every exit after this point calls ConnectAll, so connections are restored even on
		' cancel.
		Call GAdminGlobal_definst.GADM.DisconnectAll()

        ' On other cash desks no file is moved. Ok stays True and the DSN is simply repointed to
        ' the chosen folder.
        If CashDesk.TypeCodeIs(GData.GDeclaration.ECashDeskType.EMyCashDesk) Then
            ' When the target folder already has a file with that name, there are three outcomes.
            ' Yes keeps that file and only repoints the DSN. No renames it to
            ' name.yyyyMMddhhmm.SAV and then moves the current file in. Cancel aborts.
            If DBLocationT.IsAccessible Then
                Message = GGlobal.MMessage.FindMessage(9, ELabel.EMoveAccessDatabase)
                ' A line break is inserted after the "'%f'." marker before %f is replaced by the
                ' file name.
                Message = GBasicGBGlobal_definst.GB.ReplaceAllSubString(Message, "'%f'.", "'%f'." & vbCrLf)
                Message = GBasicGBGlobal_definst.GB.ReplaceAllSubString(Message, "%f", DBFileName)
                Message = Message & vbCrLf & vbCrLf & GGlobal.MMessage.FindMessage(9, ELabel.EChooseNoToOverwrite)
                Answer = GUI.GMessageBox.QuestionWithCancel(Message, GGlobal.MMessage.FindMessage(9, ELabel.EConfirmMoveAccessDatabase))
                Select Case Answer
                    Case MsgBoxResult.Yes
                        DeleteDB = False
                    Case MsgBoxResult.No
                        DeleteDB = True
                        Call DBLocationT.Rename(DBFileName & "." & VB6.Format(Now, "yyyyMMddhhmm") & ".SAV")
                    Case MsgBoxResult.Cancel
                        ChangeAccessLocation = True
                        Call GAdminGlobal_definst.GADM.ConnectAll()
                        Exit Function
                End Select
            End If
            ' Reached when the target had no file or the user chose No. A second Yes/No
            ' confirmation comes first, and anything but Yes aborts.
            If DeleteDB Then
                Message = GGlobal.MMessage.FindMessage(9, ELabel.EConfirmChangeDBLocation)
                Answer = MsgBox(Message, MsgBoxStyle.YesNo + MsgBoxStyle.Question, GGlobal.MMessage.FindMessage(9, ELabel.EConfirmMoveAccessDatabase))
                If Not Answer = MsgBoxResult.Yes Then
                    ChangeAccessLocation = True
                    Call GAdminGlobal_definst.GADM.ConnectAll()
                    Exit Function
                End If
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                Me.Refresh()
                Ok = GBasicGBGlobal_definst.GB.MakeDirectory(newpath)
                'MEMO: Must have a copy of AccessDatabase for each cash desk
                'Only the admin for first cash dest can change the location of the
                'Access Database and must move the access database to transaction database folder
                If Ok Then
                    ' If Move fails, the file is copied with overwrite and the original is
                    ' deleted. If that delete fails, Ok is False and the DSN is left unchanged
                    ' even though the copy exists at the target.
                    Ok = NewDBLocationT.Move(DBLocationT.Path)
                    If Not Ok Then
                        Ok = NewDBLocationT.Copy(DBLocationT.Path, True)
                        If Ok Then
                            Ok = NewDBLocationT.Delete()
                        End If
                    End If
                End If
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End If
        End If

		' The DSN is repointed only after every earlier step succeeded.
		If Ok Then
			Call DSN.InitAccess(DSN.Name, DBLocationT.Path)
			Ok = DSN.Update
		End If

		Call GAdminGlobal_definst.GADM.ConnectAll()
		If Ok Then
			' Setting the text raises txtDBLocation_TextChanged, which recomputes the photo path
			' for Access once the form is loaded.
			txtDBLocation.Text = DBLocationT.Path
		End If
		ChangeAccessLocation = Ok
	End Function

	Private Sub chkIsSaved_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Call UpdateContext()
	End Sub

	''' <summary>
	''' Uses the photo path browse title for the backup folder. Setting the text raises
	''' txtBackupLocation_TextChanged, which stores the path.
	''' </summary>
	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBackupLocation.Click
		Dim NewPath As String, OldPath As String

        OldPath = BackupLocation.Value
		NewPath = GUI.GGUI.ShowFolders(GGlobal.MMessage.FindMessage(9, ELabel.EExplorePhotoPath), Nothing)

		If Not NewPath = vbNullString Then
			txtBackupLocation.Text = NewPath
			Call UpdateContext()
		End If
	End Sub

    ''' <summary>
    ''' Each edit, typed or browsed, is written straight into BackupLocation.Value without any
    ''' check.
    ''' </summary>
    Private Sub txtBackupLocation_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBackupLocation.TextChanged
        BackupLocation.Value = txtBackupLocation.Text
    End Sub

End Class
