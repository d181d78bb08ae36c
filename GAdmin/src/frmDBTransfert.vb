' Copies table data from an Access file into a SQL Server database, table by table, in the order
' listed in the COPY_DATA section of a script file. ShowMe fills and locks the fields, then shows
' the form modally, and UpdateContext enables the buttons as the fields change. cmdTransfert_Click
' logs the settings and calls TransfertDataWithScript. That method checks the inputs, registers a
' DSN in the TmpDSN field and opens both databases. It can empty the targets, then hands each
' table to CopyDataBetweenTables. Every step returns a Boolean, and the error text is left in
' GB.Error for the caller to display or trace.
Option Strict Off
Option Explicit On

Imports GUI.GErrorMessage
Imports GBasicCS
Imports Microsoft.VisualBasic.Compatibility

Friend Class frmDBTransfert
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Copied from ShowMe; when False the script path, database name and server cannot be edited,
	''' and the Access path is editable only while it is empty.
	''' </summary>
	Private AllowParam As Boolean
    ''' <summary>
    ''' DSN shared by each transfer and removed only when the form closes; TransfertDataWithScript
    ''' re-points it at the chosen server and database before every run.
    ''' </summary>
    Private TmpDSN As New GBasic.GDsn
	
    ''' <summary>
    ''' Each value is the message index passed to FindMessage together with this form's message
    ''' group, so the numbers must stay in step with that message table.
    ''' </summary>
    Private Enum EfrmDBTransfert
        ETitle = 0
        ECopyDataBetweenTablesFailed = 1
        ECopyDataNotSameNumberOfFields = 2
        ECopyDataTableNotEmpty = 3
        ECopyDataNotValidTableName = 4
        ElblDatabaseName = 5
        ElblScriptPath = 6
        ElblDBSQLServerName = 7
        ElblDBAccessPath = 8
        EcmdShowLog = 9
        EChkDelete = 10
    End Enum
	
    ''' <summary>
    ''' Entry point: the arguments only pre-fill the form, and because ShowDialog is modal the call
    ''' returns only after the form has closed.
    ''' </summary>
    Public Sub ShowMe(ByRef pAllowParam As Boolean, ByRef ScriptName As String, ByRef SQLServerName As String, ByRef DatabaseName As String, ByRef DBAccessPath As String)
	
        ' Labels and the server list are loaded before the fields are set, so a server name passed
        ' in shows even if it is not among the listed servers.
        LoadMessage()
        LoadcmbDBSQLServerName()

        AllowParam = pAllowParam

        ' A bare script name is turned into a full path through GetScriptPath; an empty name
        ' leaves the field empty so the user has to browse for it.
        txtScriptPath.Text = IIf(ScriptName = "", "", GBasic.GSQLServer.GetScriptPath(ScriptName))
        txtDBAccessPath.Text = DBAccessPath
        txtDatabaseName.Text = DatabaseName
        cmbDBSQLServerName.Text = SQLServerName
        ' The Access path stays editable without AllowParam when nothing was passed in, otherwise
        ' the transfer could never be enabled.
        GUIGUIGlobal_definst.GU.SetEnabled(txtDBAccessPath, AllowParam Or Trim(txtDBAccessPath.Text) = "")
        GUIGUIGlobal_definst.GU.SetEnabled(txtDatabaseName, AllowParam)
        GUIGUIGlobal_definst.GU.SetEnabled(txtScriptPath, AllowParam)
        cmdDBAccessPath.Enabled = AllowParam Or Trim(txtDBAccessPath.Text) = ""
        cmdScriptPath.Enabled = AllowParam
        cmbDBSQLServerName.Enabled = AllowParam

        ' Sets the initial button state from the pre-filled values before the form becomes
        ' visible.
        UpdateContext()

        ShowDialog()

    End Sub
	
	''' <summary>
	''' Clears the progress labels and fetches every caption from the message tables, partly from
	''' this form's own entries and partly from the shared global messages.
	''' </summary>
	Private Sub LoadMessage()

        lblTable.Text = ""
        lblStep.Text = ""
        fraParam.Text = ""

        Text = GGlobal.MMessage.FindMessage(GFrm.EFrmMessage.EFAdminmfTransferttfrmDBTransfert, EfrmDBTransfert.ETitle)
        fraProgress.Text = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDGlobalProgress))
		
        lblScriptPath.Text = GGlobal.MMessage.FindMessage(GFrm.EFrmMessage.EFAdminmfTransferttfrmDBTransfert, EfrmDBTransfert.ElblScriptPath)
        lblDBAccessPath.Text = GGlobal.MMessage.FindMessage(GFrm.EFrmMessage.EFAdminmfTransferttfrmDBTransfert, EfrmDBTransfert.ElblDBAccessPath)
        lblDBSQLServerName.Text = GGlobal.MMessage.FindMessage(GFrm.EFrmMessage.EFAdminmfTransferttfrmDBTransfert, EfrmDBTransfert.ElblDBSQLServerName)
        lblDatabaseName.Text = GGlobal.MMessage.FindMessage(GFrm.EFrmMessage.EFAdminmfTransferttfrmDBTransfert, EfrmDBTransfert.ElblDatabaseName)
		
		cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDGlobalCancel)
		cmdTransfert.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDGlobalOK)
        cmdShowLog.Text = GGlobal.MMessage.FindMessage(GFrm.EFrmMessage.EFAdminmfTransferttfrmDBTransfert, EfrmDBTransfert.EcmdShowLog)

        ChkDelete.Text = GGlobal.MMessage.FindMessage(GFrm.EFrmMessage.EFAdminmfTransferttfrmDBTransfert, EfrmDBTransfert.EChkDelete)
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Close()
	End Sub
	
	''' <summary>
	''' Connects with the global user name and password, lists the server's databases and lets the
	''' user pick one; the connection is closed again before returning.
	''' </summary>
	Private Sub cmdDatabaseName_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDatabaseName.Click
        Dim SQLServer As New GBasic.GSQLServer
        Dim Connected As Boolean
		Dim Title As String
		Dim msg As String
        Dim DatabaseNames() As Object

        Cursor = System.Windows.Forms.Cursors.WaitCursor

        Connected = SQLServer.Connect(cmbDBSQLServerName.Text, GBasicGBGlobal_definst.GB.UserName, GBasicGBGlobal_definst.GB.Password)

		If Connected = True Then
			Title = GGlobal.MMessage.FindMessage(GFrm.EFrmMessage.EFAdminmfCreateSQLServerAccesstfrmCreateSQLServer, 3)
            msg = GGlobal.MMessage.FindMessage(GFrm.EFrmMessage.EFAdminmfCreateSQLServerAccesstfrmCreateSQLServer, 4)
            msg = GBasicGBGlobal_definst.GB.ReplaceAllSubString(msg, "%server", cmbDBSQLServerName.Text) & " :"

            ' Single-selection list, so at most the first returned item is used; an empty result,
            ' as when the user picks nothing, leaves the database name unchanged.
            DatabaseNames = GUIGUIGlobal_definst.GU.AskItems(SQLServer.GetDatabaseNames(), Nothing, Title, msg, System.Windows.Forms.SelectionMode.One, False, True, Icon)
			If DatabaseNames.Length > 0 Then
                txtDatabaseName.Text = DatabaseNames(0).ToString()
			End If
            SQLServer.Disconnect()
		End If

        ' The cursor is reset before any error is shown, so the message box does not appear with a
        ' wait cursor.
        Cursor = System.Windows.Forms.Cursors.Default

		If Connected = False Then
            Display(GBasicGBGlobal_definst.GB.Error, True, "", "", Nothing)
        End If

    End Sub
	
	''' <summary>
	''' Browse for the source Access file, starting in the DB folder under the application path;
	''' only existing .mdb files can be chosen.
	''' </summary>
	Private Sub cmdDBAccessPath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDBAccessPath.Click
        Dim OpenFileDialog As OpenFileDialog

        OpenFileDialog = New OpenFileDialog

        OpenFileDialog.InitialDirectory = GBasicGBGlobal_definst.GB.GPath & "\DB"
        OpenFileDialog.Filter = "Microsoft Access (*.mdb)|*.mdb"
        OpenFileDialog.ShowReadOnly = False
        OpenFileDialog.CheckFileExists = True
        OpenFileDialog.CheckPathExists = True

        If OpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtDBAccessPath.Text = OpenFileDialog.FileName
            OpenFileDialog = Nothing
            ' Not strictly needed, since setting the text already fires TextChanged, but it keeps
            ' the button state current.
            UpdateContext()
        End If

    End Sub
	
	''' <summary>
	''' Browse for the transfer script (*.G7), starting in the standard script folder; the chosen
	''' file must exist.
	''' </summary>
	Private Sub cmdScriptPath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdScriptPath.Click
        Dim OpenFileDialog As OpenFileDialog

        OpenFileDialog = New OpenFileDialog

        OpenFileDialog.InitialDirectory = GBasic.GSQLServer.GetScriptPath()
        OpenFileDialog.Filter = "Script (*.G7)|*.G7"
        OpenFileDialog.ShowReadOnly = False
        OpenFileDialog.CheckFileExists = True
        OpenFileDialog.CheckPathExists = True

        If OpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtScriptPath.Text = OpenFileDialog.FileName
            OpenFileDialog = Nothing
            UpdateContext()
        End If

    End Sub
	
	''' <summary>
	''' Opens the transfer trace file in Notepad; the button is enabled only when UpdateContext
	''' found the file accessible.
	''' </summary>
	Private Sub cmdShowLog_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdShowLog.Click

        Dim Trace As New GTrace(TraceSourceEnum.GTRANSFERT)

        Shell("Notepad " & Trace.TraceFilename)

    End Sub

    ''' <summary>
    ''' Runs one full transfer with the form disabled, writes start, settings, elapsed time and end
    ''' to the log, then reports either the GB.Error content or a success message.
    ''' </summary>
    Private Sub cmdTransfert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTransfert.Click
        Dim SQLServer As New GBasic.GSQLServer
        Dim ExitOK As Boolean
        Dim StartTime As Date

        ' Start navigation refresh
        Refresh()
        ' Disable all controls to avoid exit invite 
        Enabled = False
        ' Cursor switch into work
        Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Start time for the duration log line; for example, 12.3456 seconds elapsed is written as
        ' "Completed in 12.346s".
        StartTime = Now

        LogFile.LogSection("Data transfert: Start")

        LogFile.Log(TraceLevel.TraceDataLevelInfo, String.Format("Script: {0}", txtScriptPath.Text))
        LogFile.Log(TraceLevel.TraceDataLevelInfo, String.Format("DB file: {0}", txtDBAccessPath.Text))
        LogFile.Log(TraceLevel.TraceDataLevelInfo, String.Format("Server: {0}", cmbDBSQLServerName.Text))
        LogFile.Log(TraceLevel.TraceDataLevelInfo, String.Format("Database: {0}", txtDatabaseName.Text))

        ExitOK = TransfertDataWithScript(txtScriptPath.Text, cmbDBSQLServerName.Text, GBasicGBGlobal_definst.GB.UserName, GBasicGBGlobal_definst.GB.Password)

        LogFile.Log(TraceLevel.TraceDataLevelInfo, "Completed in {0:F3}s", Date.Now.Subtract(StartTime).TotalSeconds)

        LogFile.LogSection("Data transfert: End")

        ' Reset cursor and mouse
        Cursor = System.Windows.Forms.Cursors.Default
        ' Enable controls
        Enabled = True

        If ExitOK = False Then
            Display(GBasicGBGlobal_definst.GB.Error, True, "", "", Nothing)
        Else
            MsgBox(GGlobal.MMessage.FindMessage(GFrm.EFrmMessage.EFAdminmfCreateSQLServerAccesstfrmCreateSQLServer, 1), MsgBoxStyle.Information, Me.Text)
        End If

        ' Re-evaluated after the run so the Show log button becomes enabled once the trace file
        ' exists.
        UpdateContext()

    End Sub

    ''' <summary>
    ''' Each step runs only while ExitOK is still True, so the first failure skips everything after
    ''' it and leaves its error in GB.Error. The order is: script file readable, server reachable,
    ''' database present, table list read, DSN registered, both databases opened, optional emptying,
    ''' then copying. The two database objects are disposed and the progress display is reset
    ''' whatever the outcome.
    ''' </summary>
    Private Function TransfertDataWithScript(ByRef ScriptPath As String, ByRef Server As String, ByRef User As String, ByRef Password As String) As Boolean
        Dim ExitOK As Boolean
        Dim Index As Integer

        Dim MDB As New GBasic.GMDBDAO
        Dim DestMDB As New GBasic.GMDB
        Dim sTableName As String
        Dim sTableName_Trace As String
        Dim strSQL As String = Nothing

        Dim CopyTables As List(Of String) = Nothing

        Dim SQLServer As New GBasic.GSQLServer

        ' Default value
        ExitOK = True

        'Check if file exists 
        If ExitOK = True Then
            ' The script must be accessible before anything touches the server, so a wrong path
            ' fails early without opening a connection.
            ExitOK = GBasicGBGlobal_definst.GB.FileIsAccessible(ScriptPath, False)
        End If

        'open connection 
        If ExitOK = True Then
            ExitOK = SQLServer.Connect(Server, User, Password)
        End If

        ' This connection serves only to confirm that the database exists; it is closed at once
        ' and the copy goes through the DSN instead.
        If ExitOK = True Then
            ExitOK = SQLServer.IsExistDatabase(txtDatabaseName.Text)
            SQLServer.Disconnect()
            If ExitOK = False Then
                GBasicGBGlobal_definst.GB.Error.Init(GGlobal.MMessage, GFrm.EFrmMessage.EFAdminmfCreateSQLServerAccesstfrmCreateSQLServer, 2, GBasic.GDeclaration.EErrorLevel.EError, , , txtDatabaseName.Text)
            End If
        End If

        'Read State tables
        If ExitOK = True Then
            ' CopyTables stays Nothing if an earlier step failed; the later loops are all guarded
            ' by ExitOK, so they never read it in that case.
            ExitOK = ReadConfig(ScriptPath, CopyTables)
        End If

        'Connect to DB
        If ExitOK = True Then
            ' Re-points the shared DSN at the chosen server and database on every run;
            ' AddNew(False) must succeed before DestMDB can open it by name.
            TmpDSN.InitSQLServer("_TMP", Server, txtDatabaseName.Text)
            ExitOK = TmpDSN.AddNew(False)
        End If

        If ExitOK = True Then
            ' Source side: the Access file opened through DAO, whose TableDefs give the field
            ' lists and record counts.
            ExitOK = MDB.Init(txtDBAccessPath.Text, False)
        End If

        If ExitOK = True Then
            ExitOK = DestMDB.Init(TmpDSN.Name)
        End If

        'Delete data in table if requested
        If ExitOK = True AndAlso ChkDelete.Checked Then
            'Start from the end because some tables have relationships, and we need to
            'comply with the order declared in the configuration file because some tables, like GTRPAYMENTMODE,
            'have relationship to themselves. They exist with a NULL value which cannot be deleted.
            'Config file helps to copy first these existing data. This is a hack to skip this issue though....
            For Index = CopyTables.Count - 1 To 0 Step -1
                sTableName = CopyTables.Item(Index)
                strSQL = "DELETE FROM [" & sTableName & "]"
                ExitOK = DestMDB.ExecuteQuery(strSQL)
                sTableName_Trace = "Delete " & sTableName
                TraceMessage(sTableName_Trace)
                If ExitOK = False Then Exit For
            Next
        End If

        If ExitOK = True Then
            ' Maximum is one more than the table count and the value starts at 1, then rises
            ' before each copy; with 3 tables it moves 2, 3, 4 and ends full on the last table.
            progressTables.Maximum = CopyTables.Count + 1
            progressTables.Value = 1
            For Each sTableName In CopyTables
                DisplayTableName(sTableName)
                progressTables.Value = progressTables.Value + 1
                ' Perform the data transfert
                ExitOK = CopyDataBetweenTables(MDB, DestMDB, sTableName)
                If ExitOK = False Then Exit For
            Next

        End If

        ' Both databases are released even after a failure, so no connection stays open between
        ' runs.
        DestMDB.Dispose()
        MDB.Dispose()

        ' Empty strings clear the table and step labels; they go through variables because both
        ' display methods take their argument ByRef.
        sTableName = ""
        DisplayTableName(sTableName)
        sTableName = ""
        DisplayStep(sTableName)
        progressData.Value = 0
        progressTables.Value = 0

        TransfertDataWithScript = ExitOK

    End Function
	
	''' <summary>
	''' Copies between two tables of the same DAO database, as both names are looked up in MDB.Base.
	''' Local tables get one INSERT ... SELECT inside a transaction, while a linked table on either
	''' side is copied row by row with literal values. When ChkDelete is checked, the target must
	''' start empty and the row counts must match at the end.
	''' </summary>
	Private Function CopyDataBetweenTables(ByRef MDB As GBasic.GMDBDAO, ByRef sourceTableName As String, ByRef targetTableName As String) As Boolean
        Dim ExitOK As Boolean
        Dim Index As Integer

        Dim Step_Renamed As Integer

        Dim SourceTableDef As DAO.TableDef = Nothing
        Dim TargetTableDef As DAO.TableDef = Nothing

        Dim Retour As String = Nothing
        Dim strTraceMessage As String = Nothing

        Dim Fields As String = Nothing

        Dim strSQL As String = Nothing
        Dim SourceTableNumber As Integer
        Dim targetTableNumber As Integer
        Dim rsResultSet As DAO.Recordset = Nothing

        ' default value
        ExitOK = ((Not (sourceTableName = "")) And (Not (targetTableName = "")))
        If ExitOK = True Then
            SourceTableDef = Nothing
            ' An error raised while the TableDefs are enumerated is ignored and simply leaves the
            ' definition as Nothing, which is then reported as an invalid table name.
            On Error Resume Next
            Dim tabledf As DAO.TableDef
            For Each tabledf In MDB.Base.TableDefs
                If tabledf.Name = sourceTableName Then
                    SourceTableDef = tabledf
                    Exit For
                End If
            Next
            On Error GoTo 0
            ExitOK = Not (SourceTableDef Is Nothing)
        End If

        If ExitOK = True Then
            TargetTableDef = Nothing
            On Error Resume Next
            Dim tabledf As DAO.TableDef
            For Each tabledf In MDB.Base.TableDefs
                If tabledf.Name = targetTableName Then
                    TargetTableDef = tabledf
                    Exit For
                End If
            Next
            On Error GoTo 0
            ExitOK = Not (TargetTableDef Is Nothing)
        End If

        If ExitOK = False Then
            GBasicGBGlobal_definst.GB.Error.Init(GGlobal.MMessage, GFrm.EFrmMessage.EFAdminmfTransferttfrmDBTransfert, EfrmDBTransfert.ECopyDataNotValidTableName, , , "CopyDataBetweenTables", "(" & sourceTableName & ") --> (" & targetTableName & ")")
            TraceError()
        End If

        If ExitOK = True Then
            ' Logs the table name with its DAO record count, for example "CUSTOMER(250)", and
            ' sizes the row progress bar to that count plus one.
            Retour = sourceTableName & "(" & SourceTableDef.RecordCount & ")"
            TraceMessage(Retour)
            progressData.Maximum = SourceTableDef.RecordCount + 1
            progressData.Value = 1
            Step_Renamed = 1
        End If

        If ExitOK = True Then
            ' The copy lists columns from the source only, so both tables must have the same
            ' number of fields; names and types are not compared.
            ExitOK = (SourceTableDef.Fields.Count = TargetTableDef.Fields.Count)
            If ExitOK = False Then
                GBasicGBGlobal_definst.GB.Error.Init(GGlobal.MMessage, GFrm.EFrmMessage.EFAdminmfTransferttfrmDBTransfert, EfrmDBTransfert.ECopyDataNotSameNumberOfFields, , , "CopyDataBetweenTables", sourceTableName & " (" & SourceTableDef.Fields.Count & ") ; " & targetTableName & " (" & TargetTableDef.Fields.Count & ")")
                TraceError()
            End If
        End If

        If ExitOK = True Then
            'Check if the table to copy (target) is empty ? (Avoid duplicate data)
            If ChkDelete.Checked Then
                strSQL = "SELECT COUNT(*) AS Num FROM [" & targetTableName & "]"
                ' The returned count is the number of rows the query produced, so a COUNT(*) must
                ' yield exactly one row before its first column is read as the real count.
                ExitOK = MDB.ExecuteQueryWithResult(strSQL, rsResultSet, targetTableNumber)
                ExitOK = ExitOK And targetTableNumber = 1
                If ExitOK = True Then
                    targetTableNumber = rsResultSet.Fields(0).Value
                    ExitOK = (targetTableNumber = 0)
                    If ExitOK = False Then
                        GBasicGBGlobal_definst.GB.Error.Init(GGlobal.MMessage, GFrm.EFrmMessage.EFAdminmfTransferttfrmDBTransfert, EfrmDBTransfert.ECopyDataTableNotEmpty, , , "CopyDataBetweenTables", targetTableName & " (" & targetTableNumber & ")")
                        TraceError()
                    End If
                End If
            End If
        End If

        If ExitOK = True Then
            'Fields list
            Fields = ""
            ' Builds the column list from the source definition, for example "ID, Name, Code"; the
            ' same list is used in both the INSERT and the SELECT.
            For Index = 0 To SourceTableDef.Fields.Count - 1
                Fields = Fields & (SourceTableDef.Fields.Item(Index).Name)
                If (Index <> SourceTableDef.Fields.Count - 1) Then Fields = Fields & ", "
            Next
            ' DAO leaves SourceTableName empty for local tables, so the single set-based INSERT is
            ' used only when neither table is linked.
            ExitOK = (SourceTableDef.SourceTableName = "" And TargetTableDef.SourceTableName = "")
            If ExitOK = True Then
                strSQL = "INSERT INTO [" & targetTableName & "] (" & Fields & ") SELECT " & Fields & " FROM [" & sourceTableName & "]"
                ExitOK = MDB.BeginTransaction()
                If ExitOK = True Then
                    On Error Resume Next
                    ' Set to False first because, under Resume Next, an exception from
                    ' ExecuteQuery skips the assignment, and the transaction would otherwise be
                    ' ended as a success.
                    ExitOK = False
                    ExitOK = MDB.ExecuteQuery(strSQL)
                    On Error GoTo 0

                    ' EndTransaction receives the query result, and the outcome is True only when
                    ' both the query and ending the transaction succeeded.
                    ExitOK = MDB.EndTransaction(ExitOK) And ExitOK

                    ' The count check runs only with ChkDelete, because only then was the target
                    ' known to be empty, so equal counts mean every row arrived.
                    If ExitOK = True And ChkDelete.Checked Then
                        strSQL = "SELECT COUNT(*) AS Num FROM " & sourceTableName
                        ExitOK = MDB.ExecuteQueryWithResult(strSQL, rsResultSet, SourceTableNumber)
                        ExitOK = ExitOK And SourceTableNumber = 1
                        If ExitOK = True Then
                            SourceTableNumber = rsResultSet.Fields(0).Value
                            strSQL = "SELECT COUNT(*) AS Num FROM " & targetTableName
                            ExitOK = MDB.ExecuteQueryWithResult(strSQL, rsResultSet, targetTableNumber)
                            ExitOK = ExitOK And targetTableNumber = 1
                            If ExitOK = True Then
                                targetTableNumber = rsResultSet.Fields(0).Value
                            End If
                        End If
                        ExitOK = ExitOK And SourceTableNumber = targetTableNumber
                        If ExitOK = False Then
                            GBasicGBGlobal_definst.GB.Error.Init(GGlobal.MMessage, GFrm.EFrmMessage.EFAdminmfTransferttfrmDBTransfert, EfrmDBTransfert.ECopyDataBetweenTablesFailed, , , "CopyDataBetweenTables", sourceTableName & " (" & SourceTableDef.Fields.Count & ") ; " & targetTableName & " (" & TargetTableDef.Fields.Count & ")")
                            TraceError()
                        End If
                    End If
                End If
            Else
                ' Row-by-row path: each source row becomes one INSERT with literal values,
                ' formatted by type through the GBasic helpers for the Access driver.
                strSQL = "SELECT " & Fields & " FROM [" & sourceTableName & "]"
                ExitOK = MDB.ExecuteQueryWithResult(strSQL, rsResultSet, SourceTableNumber)

                If ExitOK = True And SourceTableNumber > 0 Then
                    rsResultSet.MoveFirst()
                    While rsResultSet.EOF = False
                        Step_Renamed = Step_Renamed + 1
                        ' Guarded because DAO's RecordCount can be lower than the rows actually
                        ' read, and a ProgressBar value above Maximum throws.
                        If progressData.Value + 1 <= progressData.Maximum Then
                            progressData.Value = progressData.Value + 1
                        End If
                        ' Step starts at 1 and rises before the test, so the first update comes on
                        ' the ninth row. With 200 records, Maximum is 201 and 10/201 shows as
                        ' "04.98 %".
                        If Step_Renamed Mod 10 = 0 Then
                            strTraceMessage = VB6.Format(Step_Renamed / progressData.Maximum, "00.00 %")
                            DisplayStep(strTraceMessage)
                        End If
                        strSQL = "INSERT INTO [" & targetTableName & "] (" & Fields & ") VALUES("
                        For Index = 0 To rsResultSet.Fields.Count - 1
                            If IsDBNull(rsResultSet.Fields(Index).Value) = True Then
                                strSQL = strSQL & "NULL"
                            Else
                                Select Case rsResultSet.Fields(Index).Type
                                    Case DAO.DataTypeEnum.dbChar, DAO.DataTypeEnum.dbMemo, DAO.DataTypeEnum.dbText
                                        Dim GBStr As GBasic.GBString = New GBasic.GBString
                                        GBStr.SQLToVB(rsResultSet.Fields.Item(Index))
                                        strSQL = strSQL & GBStr.VBtoSQL()
                                    Case DAO.DataTypeEnum.dbByte, DAO.DataTypeEnum.dbInteger, DAO.DataTypeEnum.dbLong, DAO.DataTypeEnum.dbSingle, DAO.DataTypeEnum.dbBigInt, DAO.DataTypeEnum.dbNumeric, DAO.DataTypeEnum.dbDecimal, DAO.DataTypeEnum.dbFloat
                                        strSQL = strSQL & rsResultSet.Fields(Index).Value
                                    Case DAO.DataTypeEnum.dbDouble
                                        Dim GBDbl As GBasic.GBDouble = New GBasic.GBDouble
                                        GBDbl.SQLToVB(rsResultSet.Fields.Item(Index))
                                        strSQL = strSQL & GBDbl.VBtoSQL()
                                    Case DAO.DataTypeEnum.dbBoolean
                                        Dim GBbool As GBasic.GBBoolean = New GBasic.GBBoolean
                                        GBbool.SQLToVB(rsResultSet.Fields(Index).Value, GBasic.GDeclaration.EDBDriverType.EDRVAccess)
                                        strSQL = strSQL & GBbool.VBtoSQL(GBasic.GDeclaration.EDBDriverType.EDRVAccess)
                                    Case DAO.DataTypeEnum.dbDate, DAO.DataTypeEnum.dbTime, DAO.DataTypeEnum.dbTimeStamp
                                        Dim GBDate As GBasic.GBDate = New GBasic.GBDate
                                        GBDate.SQLToVB(rsResultSet.Fields.Item(Index))
                                        If GBDate.TimeIsNull() = True Then
                                            strSQL = strSQL & GBDate.DateVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDRVAccess)
                                        Else
                                            strSQL = strSQL & GBDate.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDRVAccess)
                                        End If
                                    Case DAO.DataTypeEnum.dbLongBinary
                                        strSQL = strSQL & "NULL"
                                    Case DAO.DataTypeEnum.dbCurrency, DAO.DataTypeEnum.dbBinary, DAO.DataTypeEnum.dbGUID, DAO.DataTypeEnum.dbVarBinary
                                        strSQL = strSQL & ""
                                        Debugger.Break()
                                End Select
                            End If
                            If Index <> rsResultSet.Fields.Count - 1 Then strSQL = strSQL & ", "
                        Next
                        strSQL = strSQL & ")"
                        ExitOK = MDB.ExecuteQuery(strSQL)
                        ' A failed insert shows the statement, traces the error and stops the
                        ' loop; rows inserted before it stay in the target.
                        If ExitOK = False Then
                            MsgBox(strSQL)
                            TraceError()
                            Exit While
                        End If
                        rsResultSet.MoveNext()
                    End While
                    rsResultSet.Close()

                    ' After a failed insert this block recomputes ExitOK from the counts; the
                    ' missing rows make them differ, so the target is emptied and the copy is
                    ' reported as failed.
                    If ChkDelete.Checked Then
                        strSQL = "SELECT COUNT(*) AS Num FROM " & sourceTableName
                        ExitOK = MDB.ExecuteQueryWithResult(strSQL, rsResultSet, SourceTableNumber)
                        ExitOK = ExitOK And SourceTableNumber = 1
                        If ExitOK = True Then
                            SourceTableNumber = rsResultSet.Fields(0).Value
                            rsResultSet.Close()
                            strSQL = "SELECT COUNT(*) AS Num FROM " & targetTableName
                            ExitOK = MDB.ExecuteQueryWithResult(strSQL, rsResultSet, targetTableNumber)
                            ExitOK = ExitOK And targetTableNumber = 1
                            If ExitOK = True Then
                                targetTableNumber = rsResultSet.Fields(0).Value
                                rsResultSet.Close()
                            End If
                            ExitOK = ExitOK And SourceTableNumber = targetTableNumber
                            ' Table is not fully transfered : delete table
                            If ExitOK = False Then
                                strSQL = "DELETE FROM [" & targetTableName & "]"
                                MDB.ExecuteQuery(strSQL)
                            End If
                        End If
                    End If
                    If ExitOK = False Then
                        GBasicGBGlobal_definst.GB.Error.Init(GGlobal.MMessage, GFrm.EFrmMessage.EFAdminmfTransferttfrmDBTransfert, EfrmDBTransfert.ECopyDataBetweenTablesFailed, , , "CopyDataBetweenTables", sourceTableName & " (" & SourceTableDef.Fields.Count & ") ; " & targetTableName & " (" & TargetTableDef.Fields.Count & ") " & targetTableNumber & "/" & SourceTableNumber)
                        TraceError()
                    End If

                End If
                rsResultSet = Nothing
            End If
            SourceTableDef = Nothing
            TargetTableDef = Nothing
        End If

        CopyDataBetweenTables = ExitOK

    End Function

    ''' <summary>
    ''' Copies one table from the DAO source to the table of the same name in the DSN database,
    ''' always row by row with literal values. Literals follow the destination's BaseType for
    ''' booleans and dates and use invariant formatting for numbers. ChkDelete again requires an
    ''' empty target first and matching counts at the end, and the target is emptied if the counts
    ''' differ.
    ''' </summary>
    Private Function CopyDataBetweenTables(ByVal MDB As GBasic.GMDBDAO, ByVal DestMDB As GBasic.GMDB, ByVal sourceTableName As String) As Boolean
        Dim ExitOK As Boolean
        Dim Index As Integer

        Dim Step_Renamed As Integer

        Dim SourceTableDef As DAO.TableDef = Nothing

        Dim Fields As String = Nothing

        Dim strSQL As String = Nothing
        Dim SourceTableNumber As Integer
        Dim targetTableNumber As Integer
        Dim rsResultSet As DAO.Recordset = Nothing

        ' default value
        ExitOK = Not (String.IsNullOrEmpty(sourceTableName)) AndAlso MDB IsNot Nothing AndAlso DestMDB IsNot Nothing

        If ExitOK = True Then
            SourceTableDef = Nothing
            On Error Resume Next
            Dim tabledf As DAO.TableDef
            For Each tabledf In MDB.Base.TableDefs
                If tabledf.Name = sourceTableName Then
                    SourceTableDef = tabledf
                    Exit For
                End If
            Next
            On Error GoTo 0
            ExitOK = Not (SourceTableDef Is Nothing)
        End If

        If ExitOK = True Then
            Dim Retour As String = sourceTableName & "(" & SourceTableDef.RecordCount & ")"
            TraceMessage(Retour)
            ' Clamped because a DAO record count can be negative, as it is for linked tables;
            ' Maximum therefore stays at least 1.
            progressData.Maximum = Math.Max(SourceTableDef.RecordCount, 0) + 1
            progressData.Value = 1
            Step_Renamed = 1

            Dim rs As GBasic.GMDBResultSet = Nothing
            ' TOP 1 returns only the shape of the destination table, which is used to compare its
            ' column count with the source definition.
            ExitOK = DestMDB.ExecuteQueryWithResultNoNbr("SELECT TOP 1 * FROM [" & sourceTableName & "]", rs)
            If ExitOK = True Then
                ExitOK = (SourceTableDef.Fields.Count = rs.FieldCount)
            End If
            If ExitOK = False Then
                Dim iCount As Integer = 0
                If rs IsNot Nothing Then
                    iCount = rs.FieldCount
                End If
                ' The message carries the source field count and the destination column count;
                ' iCount stays 0 when the destination query returned no result set.
                GBasicGBGlobal_definst.GB.Error.Init(GGlobal.MMessage, GFrm.EFrmMessage.EFAdminmfTransferttfrmDBTransfert, EfrmDBTransfert.ECopyDataNotSameNumberOfFields, , , "CopyDataBetweenTables", sourceTableName & " (" & SourceTableDef.Fields.Count & ") ; " & sourceTableName & " (" & iCount & ")")
                TraceError()
            End If
            If rs IsNot Nothing Then
                rs.Close()
            End If
        End If

        If ExitOK = True Then
            'Check if the table to copy (target) is empty ? (Avoid duplicate data)
            If ChkDelete.Checked Then
                Dim rsTable As GBasic.GMDBResultSet = Nothing
                strSQL = "SELECT COUNT(*) AS Num FROM [" & sourceTableName & "]"
                ' Destination COUNT(*): the returned row count must be 1 before the "Num" column
                ' is read; any other value means the target already holds rows.
                ExitOK = DestMDB.ExecuteQueryWithResult(strSQL, rsTable, targetTableNumber)
                ExitOK = ExitOK And targetTableNumber = 1
                If ExitOK = True Then
                    targetTableNumber = rsTable.rdoColumns("Num").Value
                    ExitOK = (targetTableNumber = 0)
                    If ExitOK = False Then
                        GBasicGBGlobal_definst.GB.Error.Init(GGlobal.MMessage, GFrm.EFrmMessage.EFAdminmfTransferttfrmDBTransfert, EfrmDBTransfert.ECopyDataTableNotEmpty, , , "CopyDataBetweenTables", sourceTableName & " (" & targetTableNumber & ")")
                        TraceError()
                    End If
                End If
                If rsTable IsNot Nothing Then
                    rsTable.Close()
                End If
            End If
        End If

        If ExitOK = True Then
            'Fields list
            Fields = ""
            For Index = 0 To SourceTableDef.Fields.Count - 1
                Fields = Fields & (SourceTableDef.Fields.Item(Index).Name)
                If (Index <> SourceTableDef.Fields.Count - 1) Then Fields = Fields & ", "
            Next

            ' Reads from the source with DAO; the number of rows read decides whether any insert
            ' happens at all.
            strSQL = "SELECT " & Fields & " FROM [" & sourceTableName & "]"
            ExitOK = MDB.ExecuteQueryWithResult(strSQL, rsResultSet, SourceTableNumber)

            If ExitOK = True And SourceTableNumber > 0 Then
                Dim sVal As String

                rsResultSet.MoveFirst()
                While rsResultSet.EOF = False
                    Step_Renamed = Step_Renamed + 1
                    If progressData.Value + 1 <= progressData.Maximum Then
                        progressData.Value = progressData.Value + 1
                    End If
                    If Step_Renamed Mod 10 = 0 Then
                        sVal = VB6.Format(Step_Renamed / progressData.Maximum, "00.00 %")
                        DisplayStep(sVal)
                    End If
                    strSQL = "INSERT INTO [" & sourceTableName & "] (" & Fields & ") VALUES("
                    For Index = 0 To rsResultSet.Fields.Count - 1
                        If IsDBNull(rsResultSet.Fields(Index).Value) = True Then
                            strSQL = strSQL & "NULL"
                        Else
                            Select Case rsResultSet.Fields(Index).Type
                                Case DAO.DataTypeEnum.dbChar, DAO.DataTypeEnum.dbMemo, DAO.DataTypeEnum.dbText
                                    Dim GBStr As GBasic.GBString = New GBasic.GBString
                                    GBStr.SQLToVB(rsResultSet.Fields.Item(Index))
                                    strSQL = strSQL & GBStr.VBtoSQL()
                                Case DAO.DataTypeEnum.dbByte, DAO.DataTypeEnum.dbInteger, DAO.DataTypeEnum.dbLong, DAO.DataTypeEnum.dbSingle, DAO.DataTypeEnum.dbBigInt, DAO.DataTypeEnum.dbNumeric, DAO.DataTypeEnum.dbDecimal, DAO.DataTypeEnum.dbFloat
                                    If IsDBNull(rsResultSet.Fields(Index).Value) Then
                                        strSQL &= "NULL"
                                    Else
                                        ' Invariant culture keeps the decimal point as "."; 3.5
                                        ' becomes "3.5" even under a culture that would print
                                        ' "3,5".
                                        strSQL &= Convert.ToString(rsResultSet.Fields(Index).Value, System.Globalization.CultureInfo.InvariantCulture)
                                    End If
                                Case DAO.DataTypeEnum.dbDouble
                                    Dim GBDbl As GBasic.GBDouble = New GBasic.GBDouble
                                    GBDbl.SQLToVB(rsResultSet.Fields.Item(Index))
                                    strSQL = strSQL & GBDbl.VBtoSQL()
                                Case DAO.DataTypeEnum.dbBoolean
                                    Dim GBbool As GBasic.GBBoolean = New GBasic.GBBoolean
                                    GBbool.SQLToVB(rsResultSet.Fields(Index).Value, GBasic.GDeclaration.EDBDriverType.EDRVAccess)
                                    ' The value is read with Access rules but written in the
                                    ' destination's dialect, which is how the boolean is carried
                                    ' across.
                                    strSQL = strSQL & GBbool.VBtoSQL(DestMDB.BaseType)
                                Case DAO.DataTypeEnum.dbDate, DAO.DataTypeEnum.dbTime, DAO.DataTypeEnum.dbTimeStamp
                                    Dim GBDate As GBasic.GBDate = New GBasic.GBDate
                                    GBDate.SQLToVB(rsResultSet.Fields.Item(Index))
                                    If GBDate.TimeIsNull() = True Then
                                        strSQL = strSQL & GBDate.DateVBtoSQL(DestMDB.BaseType)
                                    Else
                                        strSQL = strSQL & GBDate.DateTimeVBtoSQL(DestMDB.BaseType)
                                    End If
                                Case DAO.DataTypeEnum.dbLongBinary
                                    strSQL = strSQL & "NULL"
                                Case DAO.DataTypeEnum.dbCurrency
                                    strSQL &= Convert.ToString(rsResultSet.Fields(Index).Value, System.Globalization.CultureInfo.InvariantCulture)
                                Case DAO.DataTypeEnum.dbGUID
                                    Dim GuidVal As Object = rsResultSet.Fields(Index).Value
                                    ' A GUID read as raw bytes is turned into its text form first;
                                    ' the braces are then trimmed and the value quoted, so "{…}"
                                    ' becomes '…'.
                                    If TypeOf GuidVal Is Byte() Then GuidVal = New Guid(CType(GuidVal, Byte())).ToString()
                                    strSQL &= "'" & Convert.ToString(GuidVal).Trim("{"c, "}"c) & "'"
                                Case DAO.DataTypeEnum.dbBinary, DAO.DataTypeEnum.dbVarBinary
                                    ' Binary values become a hexadecimal literal; bytes 0A and FF
                                    ' give BitConverter's "0A-FF", written as 0x0AFF.
                                    strSQL &= "0x" & BitConverter.ToString(CType(rsResultSet.Fields(Index).Value, Byte())).Replace("-", "")
                            End Select
                        End If
                        If Index <> rsResultSet.Fields.Count - 1 Then strSQL = strSQL & ", "
                    Next
                    strSQL = strSQL & ")"
                    ExitOK = DestMDB.ExecuteQuery(strSQL)
                    If ExitOK = False Then
                        MsgBox(strSQL)
                        TraceError()
                        Exit While
                    End If
                    rsResultSet.MoveNext()
                End While
                rsResultSet.Close()

                If ChkDelete.Checked Then
                    strSQL = "SELECT COUNT(*) AS Num FROM [" & sourceTableName & "]"
                    ' Source count comes from DAO and destination count from the DSN; both must be
                    ' a single-row result before their values are compared.
                    ExitOK = MDB.ExecuteQueryWithResult(strSQL, rsResultSet, SourceTableNumber)
                    ExitOK = ExitOK And SourceTableNumber = 1
                    If ExitOK = True Then
                        SourceTableNumber = rsResultSet.Fields(0).Value
                        rsResultSet.Close()
                        Dim rsTable As GBasic.GMDBResultSet = Nothing
                        strSQL = "SELECT COUNT(*) AS Num FROM [" & sourceTableName & "]"
                        ExitOK = DestMDB.ExecuteQueryWithResult(strSQL, rsTable, targetTableNumber)
                        ExitOK = ExitOK And targetTableNumber = 1
                        If ExitOK = True Then
                            targetTableNumber = rsTable.rdoColumns("Num").Value
                            rsTable.Close()
                        End If
                        ExitOK = ExitOK And SourceTableNumber = targetTableNumber
                        ' Table is not fully transfered : delete table
                        If ExitOK = False Then
                            ' Removes the partial copy so a later run with ChkDelete still finds
                            ' an empty target.
                            strSQL = "DELETE FROM [" & sourceTableName & "]"
                            DestMDB.ExecuteQuery(strSQL)
                        End If
                    End If
                End If
                If ExitOK = False Then
                    GBasicGBGlobal_definst.GB.Error.Init(GGlobal.MMessage, GFrm.EFrmMessage.EFAdminmfTransferttfrmDBTransfert, EfrmDBTransfert.ECopyDataBetweenTablesFailed, , , "CopyDataBetweenTables", sourceTableName & " (" & SourceTableDef.Fields.Count & ") ; " & sourceTableName & " (" & targetTableNumber & ") " & targetTableNumber & "/" & SourceTableNumber)
                    TraceError()
                End If

            ElseIf ExitOK = True AndAlso rsResultSet IsNot Nothing Then
                rsResultSet.Close()
            End If
            rsResultSet = Nothing
        End If
        SourceTableDef = Nothing

        CopyDataBetweenTables = ExitOK

    End Function

    ''' <summary>
    ''' Returns the trimmed values of the COPY_DATA section, in file order, as the table list; the
    ''' keys are ignored. An empty section yields an empty list, and the transfer then copies
    ''' nothing and succeeds.
    ''' </summary>
    Private Function ReadConfig(ByRef path As String, ByRef CopyTables As List(Of String)) As Boolean
        Dim Config As New GBasic.GConfig
        Dim ExitOK As Boolean
        Dim Index As Short
        Dim Max As Short
        Dim Sections() As String = Nothing
        Dim KeyValues() As String = Nothing

        Config.Init(path)
        ExitOK = Config.ReadSection("COPY_DATA", Max, Sections, KeyValues)

        If ExitOK = True Then
            CopyTables = New List(Of String)

            For Index = 0 To Max - 1
                CopyTables.Add(Trim(KeyValues(Index)))
            Next
        End If

        ReadConfig = ExitOK

    End Function
	
	''' <summary>
	''' Refills the server drop-down from the servers GSQLServer reports as available; clearing
	''' first avoids duplicate entries when called again.
	''' </summary>
	Private Sub LoadcmbDBSQLServerName()

        cmbDBSQLServerName.Items.Clear()

        Dim serverNames() As String = GBasic.GSQLServer.GetAvailableServerNames()
        For Each serverName As String In serverNames
            cmbDBSQLServerName.Items.Add(serverName)
        Next
    End Sub
	
    ''' <summary>
    ''' DoEvents lets the label repaint while the form is disabled during the copy, and the wait
    ''' cursor is then set again.
    ''' </summary>
    Private Sub DisplayStep(ByRef Step_Renamed As String)
        lblStep.Text = Step_Renamed
        System.Windows.Forms.Application.DoEvents()
        Cursor = System.Windows.Forms.Cursors.WaitCursor
    End Sub
	
	Private Sub DisplayTableName(ByRef TableName As String)
		lblTable.Text = TableName
		System.Windows.Forms.Application.DoEvents()
		Cursor = System.Windows.Forms.Cursors.WaitCursor
	End Sub
	
	''' <summary>
	''' Called after every field change and after each run. The Transfert button needs all four
	''' fields filled, and the database browse button needs a server name and an editable database
	''' field.
	''' </summary>
	Private Sub UpdateContext()
		Dim bFound As Boolean
		
		'The trace file is accessible
        cmdShowLog.Enabled = GBasicGBGlobal_definst.GB.FileIsAccessible(New GBasicCS.GTrace(TraceSourceEnum.GTRANSFERT).TraceFilename, False)

		cmdDatabaseName.Enabled = (Trim(cmbDBSQLServerName.Text) <> "") And (txtDatabaseName.Enabled)
        
		'All fields are OK
		bFound = True
        ' "And" does not short-circuit, so IsFieldValid runs for every field and each label is
        ' updated even after one field has failed.
        bFound = bFound And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(txtDatabaseName.Text) <> "", lblDatabaseName)
        bFound = bFound And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(cmbDBSQLServerName.Text) <> "", lblDBSQLServerName)
        bFound = bFound And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(txtDBAccessPath.Text) <> "", lblDBAccessPath)
        bFound = bFound And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(txtScriptPath.Text) <> "", lblScriptPath)
		cmdTransfert.Enabled = bFound

	End Sub
	
	''' <summary>
	''' Removes the shared DSN once, when the form closes, rather than after each transfer.
	''' </summary>
	Private Sub frmDBTransfert_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        TmpDSN.Delete(False)
	End Sub
	
	Private Sub txtDatabaseName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDatabaseName.TextChanged
		UpdateContext()
	End Sub
	
	Private Sub txtDBAccessPath_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDBAccessPath.TextChanged
		UpdateContext()
	End Sub
	
	Private Sub cmbDBSQLServerName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDBSQLServerName.TextChanged
		UpdateContext()
	End Sub

    Private Sub cmbDBSQLServerName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDBSQLServerName.SelectedIndexChanged
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Writes a progress line, such as a table name with its record count, at debug level to the
    ''' transfer log.
    ''' </summary>
    Private Sub TraceMessage(ByRef Message As String)

        LogFile.Log(TraceLevel.TraceDataLevelDebug, Message)

    End Sub

    ''' <summary>
    ''' Logs the current GB.Error text and info, so it must be called only after GB.Error.Init has
    ''' set the error being reported.
    ''' </summary>
    Private Sub TraceError()

        LogFile.Log(TraceLevel.TraceDataLevelError, GBasicGBGlobal_definst.GB.Error.message.Message & " " & GBasicGBGlobal_definst.GB.Error.Info)

    End Sub
End Class
