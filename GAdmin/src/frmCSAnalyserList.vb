' Lists one company's cash-state .mdb files, checks each against its own file name and status
' rules, and shows one grid row per file with the turnover and any error. Picking an item in
' lstDates sets CSStopped and calls LoadAllFiles. That resets the shared state (X, nbLine, nbErr,
' TurnOver), then calls LoadDateFiles either on the company folder or on each dated subfolder in
' the period, and binds X to TDBGrid. LoadDateFiles appends rows and records problems through
' AddError. UpdateContext enables the buttons from the current row and mode, and every file action
' works on the path that getCurrentFile returns. CompanyCode must be set before the form loads,
' because Load already lists folders and files under it.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.IO

Friend Class frmCSAnalyserList
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Must be set by the caller before showing the form; it names the company folder and the
	''' "&lt;code&gt;-*.mdb" pattern that LoadDateFiles lists.
	''' </summary>
	Public CompanyCode As GBasic.GBString
	''' <summary>
	''' Backing array of the grid: one row per listed file, NBCOL columns addressed by the C*
	''' constants. It is rebuilt by each LoadAllFiles and bound to TDBGrid at the end.
	''' </summary>
	Private X As GUI.GXArray

	''' <summary>
	''' While LoadDateFiles runs it is also the index of the row being filled, so it keeps growing
	''' across all folders of one load.
	''' </summary>
	Private nbLine As Integer 'nb CS filtered

	''' <summary>
	''' Stored in the CSTATE column of each row; any value other than EErrNone paints the row red.
	''' AddError also uses the value as the message number passed to FindMessage(4, ...).
	''' </summary>
	Private Enum EState
		EErrNone = 0
		EErrAccountingDate = 1
		EErrPositionNumber = 2
		EErrMissingInGAccount = 3
		EErrInGAccount = 4
		EErrInitFailed = 5
		EErrQueryFailed = 6
		EErrInvalidStatus = 7
		EErrUserCode = 8
		EErrCashDeskCode = 9
		EErrCashDeskModelCode = 10
	End Enum
		
	'enums for x() column
	Const CPATH As Short = 0
	Const CSTATE As Short = 1
	Const CFILE As Short = 2
	Const CADATE As Short = 3
	Const CSTATUS As Short = 4
	Const CCDATE As Short = 5
	Const CTURNOVER As Short = 6
	Const CACCOUNT As Short = 7
	Const CCOMMENT As Short = 8
	
	''' <summary>
	''' Column count (CPATH through CCOMMENT); LoadAllFiles sizes X with the literal upper bound 8,
	''' which must stay equal to NBCOL - 1.
	''' </summary>
	Const NBCOL As Short = 9
	
	''' <summary>
	''' Tab indexes of SSTab; for non-admins the TABFILE page is removed in Load.
	''' </summary>
	Const TABLIST As Short = 0 'used with SSTab
	Const TABFILE As Short = 1
	
	Const PANELNBCS As Short = 0 'used with statusbar
	Const PANELTURNOVER As Short = 1
	Const PANELERROR As Short = 2
	
	''' <summary>
	''' Counts AddError calls, not rows, so one file with three mismatches adds three.
	''' </summary>
	Private nbErr As Short
	''' <summary>
	''' Filled from the registry in Load and cut down to end at "MSAccess.exe".
	''' </summary>
	Private MSAccessPath As String
	''' <summary>
	''' True when a dated entry of lstDates is selected rather than the first "current" entry. It
	''' switches LoadAllFiles to the period folders and LoadDateFiles to the stricter checks.
	''' </summary>
	Private CSStopped As Boolean
	''' <summary>
	''' Raw sum of the TurnOver field of every loaded file, shown formatted in the status strip.
	''' </summary>
	Private TurnOver As Double
	
	''' <summary>
	''' Message numbers passed to FindMessage(3, ...). The members after ERequired continue the
	''' numbering from 10 (ECCOMMENT = 10, ECADATE = 11, ...), so inserting or reordering members
	''' shifts every later message.
	''' </summary>
	Private Enum EfrmCSAnalyserList
		ETitle = 0
		EcmdZipAs = 1
		EcmdSaveAs = 2
		EcmdAnalyse = 3
		ECSNumber = 4
		ETotalTurnOver = 5
		EErrFound = 6
		Eloaded = 7
		EUnloaded = 8
		ERequired = 9
		ECCOMMENT
		ECADATE
		ECSTATUS
		ECFILE
		ECCDATE
		ECTURNOVER
		ECACCOUNT
		ECurrent
		EZipFile
		ECashStateFile
		ElblStartDate
		ElblEndDate
		EcmdRefresh
		ETabList
		ETabFile
		ElblFilePath
	End Enum

	''' <summary>
	''' Opens the chosen file as a cash state in GSL, shows the detail dialog modally, then
	''' disconnects it; on failure GSL.Error is shown instead.
	''' </summary>
	Private Sub cmdAnalyse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAnalyse.Click
		Dim SCSID As New frmCSAnalyserDetail
		Dim Ret As Boolean
		Dim temp As String = ""
		Dim rest As String = ""
		Dim CompanyFile As New GBasic.GBasicFile
		Dim NewCompinyCode As New GBasic.GBString
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

		Ret = True
		CompanyFile.Path = getCurrentFile()
		' Ret is recomputed here, so only accessibility and the GSL load decide whether the dialog
		' opens.
		Ret = CompanyFile.IsAccessible(False)
		If Ret Then
			NewCompinyCode.Value = CompanyFile.GetName
			' The company code for the detail form is the leading part of the file name as split
			' by Separate on "-", not the CompanyCode field; in file-tab mode that can be another
			' company.
			NewCompinyCode.Separate("-", temp, rest, CompareMethod.Binary)
			NewCompinyCode.Value = temp
			Ret = UpgradeSupport.GSaleGSLGlobal_definst.GSL.GetSCashStateFromFile(CompanyFile.Path)
		End If
		If Ret Then
			SCSID.CompanyCode = NewCompinyCode
			SCSID.ShowDialog()
			SCSID.Dispose()
			' Disconnect comes after Dispose, so the cash state stays loaded for the whole time
			' the detail dialog is open.
			UpgradeSupport.GSaleGSLGlobal_definst.GSL.DisconnectSCashState()
		Else
			GUI.GErrorMessage.Display(UpgradeSupport.GSaleGSLGlobal_definst.GSL.Error, True, "", "", Nothing)
		End If

		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' List tab: the hidden CPATH column of the current grid row; file tab: the path typed or
	''' picked in txtFilePath.
	''' </summary>
	Private Function getCurrentFile() As String
		If SSTab.SelectedIndex = TABLIST Then
			getCurrentFile = VB.Trim(TDBGrid.Columns.Item(CPATH).Text)
		Else
			getCurrentFile = txtFilePath.Text
		End If
	End Function

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Appends one row to X for each "&lt;CompanyCode&gt;-*.mdb" file in path and validates it; the
    ''' caller must have reset nbLine, nbErr and TurnOver.
    ''' </summary>
    Private Sub LoadDateFiles(ByRef path As String)
        Dim Ret As Boolean
        Dim Rs As DAO.Recordset = Nothing
        Dim RsGACCOUNT As GBasic.GMDBResultSet = Nothing
        Dim SQLRequest As String
        Dim db As GBasic.GMDBDAO
        Dim RecordCount As Integer = Nothing
        Dim FileName As String = ""
        Dim DateFile As String = ""
        Dim UserCode As New GBasic.GBString
        Dim CashDeskModelCode As New GBasic.GBString
        Dim Status As Integer
        Dim IsCentral As String
        Dim NotInGAccount As String
        Dim UFUserCode As New GBasic.GBString
        Dim UFModelCode As New GBasic.GBString
        Dim UFCashDeskCode As New GBasic.GBString
        Dim pos As Short

        ' Splits path into its last part (DateFile), which the period checks compare with the
        ' yyyymmdd accounting date; FileName is overwritten just below by Dir.
        UpgradeSupport.GBasicGBGlobal_definst.GB.AnalyzePath(path, FileName, DateFile)
        IsCentral = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.Eloaded)
        NotInGAccount = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.EUnloaded)
        ' Sizes X to the rows already loaded from earlier folders before more are added.
        X.Redim(0, nbLine - 1, 0, NBCOL - 1)

        ' For each .mdb files
        FileName = Dir(path & "\" & CompanyCode.Value & "-*.mdb")
        Do While FileName <> ""
            Me.MyToolStripProgressBar.PerformStep()
            ' Grows X by one row for this file, so each file gets a row even if it fails to open.
            X.Redim(0, nbLine, 0, NBCOL - 1)
            X.Value(nbLine, CPATH) = path & "\" & FileName
            ' Drops the last 4 characters (".mdb") for the displayed file name.
            X.Value(nbLine, CFILE) = Microsoft.VisualBasic.Left(FileName, Microsoft.VisualBasic.Len(FileName) - 4)
            X.Value(nbLine, CSTATE) = EState.EErrNone

            db = New GBasic.GMDBDAO()
            Ret = db.Init(path & "\" & FileName, False)
            If Ret Then
                ' One result row per cash state, with TurnOver summed as Amount + Difference over
                ' the listed operation types only.
                SQLRequest = "SELECT SCS.CashDeskCode, SCS.CashDeskModelCode, SCS.UserCode, SCS.InternalRef, Status, AccountingDate, CreationDate"
                SQLRequest = SQLRequest & ", SCS.PositionNumber, Sum(SO.Amount+SO.Difference) as TurnOver"
                SQLRequest = SQLRequest & " FROM SCashState as SCS, SOperation as SO"
                SQLRequest = SQLRequest & " WHERE SCS.CompanyCode= SO.CompanyCode"
                SQLRequest = SQLRequest & " AND SCS.InternalRef=SO.SCashState_InternalRef"
                SQLRequest = SQLRequest & " AND SO.OperationType IN (0,4,7,10,13)"
                SQLRequest = SQLRequest & " GROUP BY SCS.CashDeskCode, SCS.CashDeskModelCode, SCS.UserCode,SCS.InternalRef, SCS.PositionNumber, Status, AccountingDate, CreationDate"
                Ret = db.ExecuteQueryWithResult(SQLRequest, Rs, RecordCount)
                ' With no matching operations the cash state is read alone with TurnOver 0; an
                ' empty SCashState table makes Ret False, which leads to EErrQueryFailed.
                If RecordCount = 0 Then 'No Operation ?
                    SQLRequest = "SELECT CashDeskCode, CashDeskModelCode, UserCode,InternalRef, Status, AccountingDate, CreationDate, PositionNumber, 0 as TurnOver"
                    SQLRequest = SQLRequest & " FROM SCashState"
                    Ret = db.ExecuteQueryWithResult(SQLRequest, Rs, RecordCount)
                    If RecordCount = 0 Then
                        Ret = False
                    End If
                End If
                If Ret Then
                    ' Only the first record of Rs is checked; the codes decoded from the file name
                    ' must match the ones stored in the file.
                    UnCodeFileName(FileName, CompanyCode, UFUserCode, UFModelCode, UFCashDeskCode, pos)
                    If UFUserCode.Value <> Trim(CStr(Rs.Fields("UserCode").Value)) Then
                        ' For a stored code "12" against "13" from the name, the comment tail
                        ' becomes " (=12 ; 13 <required text>)".
                        AddError(EState.EErrUserCode, nbLine, GetRequired(CStr(Rs.Fields("UserCode").Value), UFUserCode.Value))
                    End If
                    If UFCashDeskCode.Value <> Trim(CStr(Rs.Fields("CashDeskCode").Value)) Then
                        AddError(EState.EErrCashDeskCode, nbLine, GetRequired(CStr(Rs.Fields("CashDeskCode").Value), UFCashDeskCode.Value))
                    End If
                    If UFModelCode.Value <> Trim(CStr(Rs.Fields("CashDeskModelCode").Value)) Then
                        AddError(EState.EErrCashDeskModelCode, nbLine, GetRequired(CStr(Rs.Fields("CashDeskModelCode").Value), UFModelCode.Value))
                    End If

                    X.Value(nbLine, CADATE) = Trim(CStr(Rs.Fields("AccountingDate").Value))
                    X.Value(nbLine, CSTATUS) = CStr(Rs.Fields("Status").Value)
                    X.Value(nbLine, CCDATE) = CStr(Rs.Fields("CreationDate").Value)
                    X.Value(nbLine, CTURNOVER) = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithoutCodeAlpha(Rs.Fields("TurnOver").Value)
                    TurnOver = TurnOver + Rs.Fields("TurnOver").Value
                    Status = CInt(CStr(Rs.Fields("Status").Value))
                    ' Current mode only requires the status to be something other than EClosed.
                    ' Period mode checks the position number, the posted flag, the accounting date
                    ' and, on a central install, the accounting database.
                    If CSStopped = False Then
                        If Status <> ECPStatus.EClosed Then 'Status <> Closed
                            AddError(EState.EErrInvalidStatus, nbLine)
                        End If
                    Else
                        If pos <> CShort(Rs.Fields("PositionNumber").Value) Then
                            AddError(EState.EErrPositionNumber, nbLine, GetRequired(CStr(Rs.Fields("PositionNumber").Value), CStr(pos)))
                        End If
                        ' Bit test: the file is in error unless the EPosted bit is set in Status.
                        If (Status And ECPStatus.EPosted) <> ECPStatus.EPosted Then
                            AddError(EState.EErrInvalidStatus, nbLine)
                        End If
                        ' The accounting date must be the folder's date, unless the status equals
                        ' EClosed exactly.
                        If VB6.Format(Trim(CStr(Rs.Fields("AccountingDate").Value)), "yyyymmdd") <> DateFile And Status <> ECPStatus.EClosed Then 'the exported day only if Posted
                            AddError(EState.EErrAccountingDate, nbLine)
                        End If
                        ' Looks up the cash state by InternalRef in the CashState table reached
                        ' through GA; single quotes are doubled so the value stays inside the SQL
                        ' literal.
                        If GGlobal.GADMI.IsCentral Then
                            SQLRequest = " SELECT *"
                            SQLRequest = SQLRequest & " FROM CashState as CS"
                            SQLRequest = SQLRequest & " WHERE InternalRef='" & Replace(Trim(CStr(Rs.Fields("InternalRef").Value)), "'", "''") & "'"
                            Ret = UpgradeSupport.GAccountGAGlobal_definst.GA.ExecuteQueryWithResult(SQLRequest, RsGACCOUNT, RecordCount)
                            If Ret Then
                                ' The column shows the EUnloaded text when no record is found,
                                ' else the Eloaded text. If the query itself fails, the column
                                ' stays empty and no error is added.
                                X.Value(nbLine, CACCOUNT) = IIf(RecordCount = 0, NotInGAccount, IsCentral)
                                ' Error if the accounted bit is set but no record exists, or if a
                                ' record exists but the bit is clear.
                                If RecordCount = 0 And (Status And ECPStatus.EAccounted) = ECPStatus.EAccounted Then
                                    AddError(EState.EErrMissingInGAccount, nbLine)
                                End If
                                If RecordCount > 0 And (Status And ECPStatus.EAccounted) <> ECPStatus.EAccounted Then
                                    AddError(EState.EErrInGAccount, nbLine)
                                End If
                            End If
                        End If
                    End If
                Else
                    AddError(EState.EErrQueryFailed, nbLine)
                End If
            Else
                AddError(EState.EErrInitFailed, nbLine)
            End If
            ' Advanced for every file, failed ones included, so row indexes and the file count
            ' stay aligned.
            nbLine = nbLine + 1
            FileName = Dir()
            db.Dispose()
        Loop
    End Sub

	
	Private Function formatInfo(ByRef File As String, ByRef Status As String, ByRef AccountingDate As String) As String
		formatInfo = VB.Left(File & Space(25), 25) & " " & VB.Left(Status & Space(3), 3) & " " & AccountingDate
	End Function
	
	''' <summary>
	''' Decodes the user, model, cash-desk codes and position from a file name through GSL. A name
	''' with exactly three "-" is rebuilt from the file's prefix and extension with "-0" added
	''' before the extension, so GSL gets the same layout as newer names.
	''' </summary>
	Private Sub UnCodeFileName(ByRef FileName As String, ByRef Company As GBasic.GBString, ByRef UserCode As GBasic.GBString, ByRef CashDeskModelCode As GBasic.GBString, ByRef CashDeskCode As GBasic.GBString, ByRef pos As Short)
		Dim GBasicFile As New GBasic.GBasicFile
		
		If CountSubstring(FileName, "-") = 3 Then 'Ticket <=V53
			GBasicFile.Path = GetCompanyPath() & "\" & FileName
			UpgradeSupport.GSaleGSLGlobal_definst.GSL.UnCodeFileName(GBasicFile.GetPrefix() & "-0." & GBasicFile.GetExtension(), Company, UserCode, CashDeskModelCode, CashDeskCode, pos)
		Else
			UpgradeSupport.GSaleGSLGlobal_definst.GSL.UnCodeFileName(FileName, Company, UserCode, CashDeskModelCode, CashDeskCode, pos)
		End If
	End Sub
	
	''' <summary>
	''' After confirmation, deletes the current file and always reloads the list, then shows the
	''' library error if the delete failed.
	''' </summary>
	Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim dlg As New GBasic.GBasicFile()
        Dim errCode As GUI.GDeclaration.ETypeMessageBox = GUI.GDeclaration.ETypeMessageBox.MESSAGE_FILELOADED
        Dim ret As Boolean

        If GUI.GMessageBox.Display(errCode) = MsgBoxResult.Yes Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            dlg.Path = getCurrentFile()
            ret = dlg.Delete()
            ' The reload comes before the error message, so the grid already reflects the folder
            ' when the message appears.
            LoadAllFiles()

            Me.Cursor = System.Windows.Forms.Cursors.Default
            If Not ret Then
                GUI.GErrorMessage.Display(UpgradeSupport.GBasicGBGlobal_definst.GB.Error, True, "", "", Nothing)
            End If
		End If
	End Sub
	
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		' Any failure to start Access is ignored without a message.
		On Error Resume Next
		' The file path is quoted so paths with spaces reach Access as one argument.
		Call Shell(MSAccessPath & " """ & getCurrentFile() & """", AppWinStyle.NormalFocus)
	End Sub
	
	Private Sub cmdRefresh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRefresh.Click
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		LoadAllFiles()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

    ''' <summary>
    ''' Only fills txtFilePath; the file tab's Analyse button uses that text.
    ''' </summary>
    Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearch.Click
        Dim ofg As New OpenFileDialog
        ofg.FileName = Me.txtFilePath.Text
        ofg.Filter = "*.mdb|*.mdb"
        ofg.ShowReadOnly = False
        ofg.CheckFileExists = True
        ofg.CheckPathExists = True
        If ofg.ShowDialog() = DialogResult.OK Then
            Me.txtFilePath.Text = ofg.FileName
            ofg = Nothing
        End If
    End Sub

    Private Sub lstDates_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstDates.DoubleClick
        ' Double-clicking a date reloads only while the period fields are valid.
        If cmdRefresh.Enabled Then
            cmdRefresh_Click(cmdRefresh, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Copies the current file to a chosen .mdb path; choosing the source path itself (ignoring
    ''' case) does nothing.
    ''' </summary>
    Private Sub cmdSaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveAs.Click
        Dim CurrentFile As New GBasic.GBasicFile

        CurrentFile.Path = getCurrentFile()
        Dim dlg As New SaveFileDialog
        dlg.FileName = CurrentFile.GetName()
        dlg.Filter = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.ECashStateFile) & " (*.mdb)|*.mdb"
        dlg.CheckPathExists = True
        dlg.OverwritePrompt = True
        If dlg.ShowDialog() = DialogResult.OK Then
            If Not dlg.FileName.Equals(CurrentFile.Path, StringComparison.OrdinalIgnoreCase) Then
                If Not CurrentFile.Copy(dlg.FileName, False) Then
                    GUI.GErrorMessage.Display(UpgradeSupport.GBasicGBGlobal_definst.GB.Error, True, "", "", Nothing)
                End If
                dlg = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Zips the current file alone into a chosen .zip; a target equal to the source path (ignoring
    ''' case) is skipped.
    ''' </summary>
    Private Sub cmdZipAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdZipAs.Click

        Dim file As String = getCurrentFile()
        Dim collectionString As GBasic.GCollectionString
        Dim zipped As Boolean

        Dim ofd As New SaveFileDialog()
        ofd.FileName = Path.GetFileNameWithoutExtension(file) + ".zip"
        ofd.Filter = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.EZipFile) & " (*.zip)|*.zip"
        ofd.FilterIndex = 1
        ofd.OverwritePrompt = True
        ofd.CheckPathExists = True

        If ofd.ShowDialog() = DialogResult.OK Then
            If Not file.Equals(ofd.FileName, StringComparison.OrdinalIgnoreCase) Then
                Me.Cursor = Cursors.WaitCursor
                collectionString = New GBasic.GCollectionString()

                collectionString.Add(file, Nothing, Nothing, Nothing)
                ' The collection holds the single file added above, and the result flag decides
                ' whether GB.Error is shown.
                zipped = UpgradeSupport.GBasicGBGlobal_definst.GB.ZIPFiles("", collectionString, ofd.FileName, False, True, False, "", "", CType(5, GBasic.GDeclaration.EZipFactor), False)
                Me.Cursor = Cursors.Default
                If Not zipped Then
                    GUI.GErrorMessage.Display(UpgradeSupport.GBasicGBGlobal_definst.GB.Error, True, "", "", Nothing)
                End If
            End If
        End If
    End Sub

	Private Sub frmCSAnalyserList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim Reg As New GBasic.GRegistry
		Dim S As New GBasic.GBString
		
		' Both date fields start empty (NODATE), which IsPeriodFieldValid accepts in current mode.
		Me.mskEndDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE
		Me.mskStartDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE
		
		nbErr = 0
		
		' Mono takes the Refresh button's anchor (Top, Right) before the tab page has the window's
		' size: put it at the page's right.
		cmdRefresh.Left = _SSTab_TabPage0.ClientSize.Width - cmdRefresh.Width - 5
		InitTDBGrid()
		LoadMessage()
		' LoadDates selects the first list item, which raises lstDates_SelectedIndexChanged and so
		' loads and binds the files during Load.
		LoadDates()
		
		' Hidden only after the grid has been bound by the load above.
		TDBGrid.Splits(0).DisplayColumns(CSTATE).Visible = False
		
		TDBGrid.Splits(0).DisplayColumns(CTURNOVER).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
		TDBGrid.Splits(0).DisplayColumns(CSTATUS).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
		TDBGrid.Splits(0).DisplayColumns(CCOMMENT).AllowSizing = False
		
		' The default value of Access's open command is read; if found, Open is enabled and the
		' text is cut at the last "MSAccess.exe" (case-insensitive), e.g. C:\Office\MSACCESS.EXE
		' /NOSTARTUP %1 becomes C:\Office\MSAccess.exe.
		Reg.Hkey = GBasic.GDeclaration.HKEY_REGISTRY.HKEY_LOCAL_MACHINE
		Reg.Path = "SOFTWARE\Classes\Applications\MSACCESS.EXE\shell\open\command"
		
		If Reg.ReadString("", MSAccessPath) Then
			Me.cmdOpen.Enabled = True
			S.Value = MSAccessPath
			MSAccessPath = Microsoft.VisualBasic.Left(S.Value, S.LastPosition("MSAccess.exe", CompareMethod.Text) - 1) & "MSAccess.exe"
		End If

		' Non-admins lose Open, Delete, Save As and the file tab; LoadMessage has already
		' captioned TABFILE, so its index was still valid there.
		Me.cmdOpen.Visible = GGlobal.GADMI.Cashier.IsAdmin
		Me.cmdDelete.Visible = GGlobal.GADMI.Cashier.IsAdmin
		Me.cmdSaveAs.Visible = GGlobal.GADMI.Cashier.IsAdmin
		If GGlobal.GADMI.Cashier.IsAdmin = False Then
			SSTab.TabPages.Remove(_SSTab_TabPage1)
		End If


	End Sub
	
	''' <summary>
	''' Drops the references to the shared company code and to the grid array when the form closes.
	''' </summary>
	Private Sub frmCSAnalyserList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		Me.CompanyCode = Nothing
		Me.X = Nothing
	End Sub
	
	Private Sub mskEndDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskEndDate.Change
		UpdateContext()
	End Sub
	
	Private Sub mskStartDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskStartDate.Change
		UpdateContext()
	End Sub

    ''' <summary>
    ''' Switching to the file tab blanks every status-strip item, since the counts and totals
    ''' describe the list tab only.
    ''' </summary>
    Private Sub SSTab_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab.SelectedIndexChanged
        Static PreviousTab As Short = Me.SSTab.SelectedIndex
        Dim Item As System.Windows.Forms.ToolStripItem

        If Me.SSTab.SelectedIndex = TABFILE Then
            For Each Item In MyStatusStrip.Items
                Item.Text = ""
            Next Item
        End If

        PreviousTab = Me.SSTab.SelectedIndex
    End Sub

    Private Sub TDBGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid.DoubleClick
        If cmdAnalyse.Enabled Then
            cmdAnalyse_Click(cmdAnalyse, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Paints the whole row red when its CSTATE holds any error.
    ''' </summary>
    Private Sub TDBGrid_FetchCellStyle(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles TDBGrid.FetchCellStyle
        Dim Row As Short = eventArgs.Row

        If X.Value(Row, CSTATE) <> EState.EErrNone Then
            eventArgs.CellStyle.ForeColor = System.Drawing.Color.Red
        End If
    End Sub

    Private Sub TDBGrid_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid.RowColChange
        UpdateContext()
    End Sub
	
	''' <summary>
	''' The first item means the current files; any other item is a dated folder.
	''' </summary>
	Private Sub lstDates_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstDates.SelectedIndexChanged
		Dim selectedDate As String
		Dim gbasicDate As New GBasic.GBDate

		CSStopped = Not lstDates.GetSelected(0)
		If CSStopped Then
			' Item text is "#### ## ##": year from characters 1-4, month from 6-7, day from the
			' last 2.
			selectedDate = VB.Trim(VB6.GetItemString(lstDates, lstDates.SelectedIndex))
			selectedDate = DateSerial(VB.Left(selectedDate, 4), Mid(selectedDate, 6, 2), Microsoft.VisualBasic.Right(selectedDate, 2))
			gbasicDate.Value = CDate(selectedDate)
			' Start and end are both set to the selected day, so the load covers just that folder.
			Me.mskStartDate.Text = gbasicDate.DateFormatString()
			Me.mskEndDate.Text = gbasicDate.DateFormatString()
		Else
			Me.mskStartDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE
			Me.mskEndDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE
		End If
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		LoadAllFiles()
		Me.Cursor = System.Windows.Forms.Cursors.Default
		UpdateContext()
	End Sub

	''' <summary>
	''' Company folder: GB.GPath &amp; "\DB\" &amp; CompanyCode.
	''' </summary>
	Private Function GetCompanyPath() As String
		GetCompanyPath = UpgradeSupport.GBasicGBGlobal_definst.GB.GPath & "\DB\" & CompanyCode.Value
	End Function

	''' <summary>
	''' Fills lstDates with the "current" entry followed by each subfolder whose name is 8 digits,
	''' shown as "#### ## ##".
	''' </summary>
	Private Sub LoadDates()
		Dim DateString As String = ""
		Dim d As New GBasic.GDirectory

		lstDates.Items.Clear()
		lstSorted.Items.Clear()
		d.Root = GetCompanyPath
		If d.FindFirstSubDirectoryWithoutPath(DateString) Then
			Do
				If Len(DateString) = 8 And IsNumeric(DateString) Then
					lstSorted.Items.Add(VB6.Format(DateString, "#### ## ##"))
				End If
			Loop While d.FindNextSubDirectoryWithoutPath(DateString)
		End If
		
		lstDates.Items.Add(GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.ECurrent))
		' lstSorted is read from the last item to the first, so lstDates lists the dates in the
		' reverse of lstSorted's order.
		For i As Short = lstSorted.Items.Count - 1 To 0 Step -1
			DateString = VB6.GetItemString(lstSorted, i)
			lstDates.Items.Add(DateString)
		Next
		' Always true because the current entry was just added; selecting it fires the first load.
		If lstDates.Items.Count > 0 Then
			lstDates.SetSelected(0, True)
		End If
	End Sub
	
	''' <summary>
	''' Sets every caption from the message table and the global GUI translations; run before any
	''' tab page is removed.
	''' </summary>
	Private Sub LoadMessage()
		Me.Text = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.ETitle)
		cmdOpen.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EcmdOpen)
		cmdClose.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EcmdClose)
		cmdDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EcmdDelete)
		cmdSaveAs.Text = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.EcmdSaveAs) & "..."
		cmdZipAs.Text = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.EcmdZipAs) & "..."
		cmdAnalyse.Text = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.EcmdAnalyse)
		
		lblStartDate.Text = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.ElblStartDate)
		lblEndDate.Text = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.ElblEndDate)
		cmdRefresh.Text = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.EcmdRefresh)

        TDBGrid.Columns.Item(CCOMMENT).Caption = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.ECCOMMENT)
        TDBGrid.Columns.Item(CADATE).Caption = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.ECADATE)
        TDBGrid.Columns.Item(CSTATUS).Caption = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.ECSTATUS)
        TDBGrid.Columns.Item(CFILE).Caption = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.ECFILE)
        TDBGrid.Columns.Item(CCDATE).Caption = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.ECCDATE)
        TDBGrid.Columns.Item(CTURNOVER).Caption = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.ECTURNOVER)
        TDBGrid.Columns.Item(CACCOUNT).Caption = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.ECACCOUNT)
		
		SSTab.TabPages.Item(TABLIST).Text = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.ETabList)
		SSTab.TabPages.Item(TABFILE).Text = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.ETabFile)

		Me.lblFilePath.Text = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.ElblFilePath)

	End Sub
	
	''' <summary>
	''' Recomputes which buttons and fields are enabled from the current grid row, the selected tab
	''' and the mode.
	''' </summary>
	Private Sub UpdateContext()
		Dim ZipSelected As Boolean

		' True when the current row's status has the EAccounted bit set; such files cannot be
		' deleted.
		ZipSelected = TDBGrid.Columns.Item(CSTATUS).Text <> "" AndAlso (CInt(TDBGrid.Columns.Item(CSTATUS).Text) And ECPStatus.EAccounted) = ECPStatus.EAccounted
		Me.cmdDelete.Enabled = nbLine > 0 And Not ZipSelected
		Me.cmdSaveAs.Enabled = nbLine > 0
		' List tab: needs at least one row and a row that did not fail to open. File tab: needs a
		' non-empty path.
		Me.cmdAnalyse.Enabled = ((SSTab.SelectedIndex = TABLIST) And (nbLine > 0) And (TDBGrid.Columns.Item(CSTATE).Text <> CStr(EState.EErrInitFailed))) _
						Or ((SSTab.SelectedIndex = TABFILE) And (Me.txtFilePath.Text <> ""))

		' Refresh also marks the date labels as valid or invalid through IsPeriodFieldValid.
		Me.cmdRefresh.Enabled = IsPeriodFieldValid(Me.mskStartDate.Text, Me.mskEndDate.Text, Me.lblStartDate, Me.lblEndDate)
		Me.mskStartDate.GEnabled = CSStopped
		Me.mskEndDate.GEnabled = CSStopped

		Me.cmdPeriod.Enabled = CSStopped
	End Sub
	
	''' <summary>
	''' Records an error on row i. The comment text comes only from the row's first error, but
	''' CSTATE is overwritten each time, so the state ends as the last error while the comment shows
	''' the first.
	''' </summary>
	Private Sub AddError(ByRef State As EState, ByRef i As Integer, Optional ByRef Comment As String = "")
        If X.Value(i, CSTATE) = CStr(EState.EErrNone) Then
            X.Value(i, CCOMMENT) = GGlobal.MMessage.FindMessage(4, CShort(State)) & Comment
		End If
		X.Value(i, CSTATE) = State

		nbErr = nbErr + 1
	End Sub
	
	''' <summary>
	''' Builds the comment tail " (=&lt;found&gt; ; &lt;required&gt; &lt;required text&gt;)",
	''' trimming only the found value.
	''' </summary>
	Private Function GetRequired(ByVal Value As String, ByVal RequiredValue As String) As String
		GetRequired = " (=" & VB.Trim(Value) & " ; " & RequiredValue & " " & GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.ERequired) & ")"
	End Function

	''' <summary>
	''' Counts the files matching "*-*-*-*-*.mdb" in every 8-digit dated subfolder whose date lies
	''' inside the inclusive range; used only as the progress bar maximum.
	''' </summary>
	Private Function GetFilesCount(ByVal path As String, ByVal startDate As GBasic.GBDate, ByVal endDate As GBasic.GBDate) As Integer
		Dim gbasicDate As New GBasic.GBDate
		Dim count As Integer = 0
		Dim dateString As String

		Dim subdirectoryEntries() As String = Directory.GetDirectories(path)
		For Each subdirectory As String In subdirectoryEntries
			dateString = New System.IO.DirectoryInfo(subdirectory).Name
			If Len(dateString) = 8 And IsNumeric(dateString) Then
				gbasicDate.Value = GetDateFromDir(dateString)
				If (gbasicDate.IsSupOrEgalTo(startDate)) And (gbasicDate.IsInfOrEgalTo(endDate)) Then
					count = count + Directory.GetFiles(subdirectory, "*-*-*-*-*.mdb").Length
				End If
			End If
		Next

		GetFilesCount = count
	End Function

	''' <summary>
	''' Rebuilds the whole list. It resets the row, error and turnover totals, loads the current
	''' folder or each dated folder in the period, then updates the status strip and binds X to the
	''' grid.
	''' </summary>
	Private Sub LoadAllFiles()
		Dim d As New GBasic.GDirectory
		Dim dirFound As Boolean
		Dim startDate As New GBasic.GBDate
		Dim endDate As New GBasic.GBDate
		Dim gbaDate As New GBasic.GBDate
		Dim dateDir As String = ""

		nbLine = 0
		nbErr = 0
		X = New GUI.GXArray
		' With nbLine at 0 the array starts with no rows.
		X.Redim(0, nbLine - 1, 0, 8)
		TDBGrid.MoveFirst()
		TurnOver = 0
		Me.MyToolStripProgressBar.Value = 0
		If CSStopped Then 'Period

			' CDate expects valid text; the date list, the period dialog and the Refresh button
			' (enabled only when IsPeriodFieldValid passes) all supply it.
			startDate.Value = CDate(Me.mskStartDate.Text)
			endDate.Value = CDate(Me.mskEndDate.Text)

			d.Root = GetCompanyPath()
			Me.MyToolStripProgressBar.Maximum = GetFilesCount(d.Root, startDate, endDate)
			dirFound = d.FindFirstSubDirectoryWithoutPath(dateDir)
			Do While dirFound
				If Len(dateDir) = 8 And IsNumeric(dateDir) Then
					gbaDate.Value = GetDateFromDir(dateDir)
					' Both ends are inclusive, matching GetFilesCount.
					If (gbaDate.IsSupOrEgalTo(startDate)) And (gbaDate.IsInfOrEgalTo(endDate)) Then
						LoadDateFiles(d.Root & "\" & dateDir)
					End If
				End If
				dirFound = d.FindNextSubDirectoryWithoutPath(dateDir)
			Loop
		Else
			' Current mode counts the matching files of the company folder directly for the
			' progress bar.
			Me.MyToolStripProgressBar.Maximum = Directory.GetFiles(GetCompanyPath(), "*-*-*-*.mdb").Length
			LoadDateFiles(GetCompanyPath())
		End If
		With ToolStripStatusLabelError
			If nbErr > 0 Then
				.Image = ImageList.Images.Item(0)
				.Text = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.EErrFound) & " (" & CStr(nbErr) & ")"
			Else
				.Image = Nothing
				.Text = ""
			End If
		End With
		' nbLine here is the total file count across all folders loaded.
		ToolStripStatusLabelCS.Text = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.ECSNumber) & " : " & nbLine
		ToolStripStatusLabelTurnOver.Text = GGlobal.MMessage.FindMessage(3, EfrmCSAnalyserList.ETotalTurnOver) & " : " & UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(TurnOver)

		Me.MyToolStripProgressBar.Value = 0
		X.BindToGrid(TDBGrid)
		TDBGrid.Refresh()

	End Sub
	
	''' <summary>
	''' Each date field is valid if it parses as a date, or if it is NODATE while in current mode.
	''' In period mode with both dates filled in, start must not be after end, and that result
	''' re-marks both labels.
	''' </summary>
	Private Function IsPeriodFieldValid(ByRef StartField As String, ByRef EndField As String, ByRef lblStart As Object, ByRef lblEnd As Object) As Boolean
		Dim Acc As Boolean
		Dim Date1, Date2 As New GBasic.GBDate
		
		Acc = True
		Acc = Acc And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid((UpgradeSupport.GUIGUIGlobal_definst.GU.IsDateFieldValid(StartField) Or (StartField = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE And Me.CSStopped = False)), lblStart)
		Acc = Acc And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid((UpgradeSupport.GUIGUIGlobal_definst.GU.IsDateFieldValid(EndField) Or (EndField = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE And Me.CSStopped = False)), lblEnd)
		If Acc And StartField <> UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE And EndField <> UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE And Me.CSStopped Then
			Date1.Value = CDate(StartField)
			Date2.Value = CDate(EndField)
			Acc = Date1.IsInfOrEgalTo(Date2)
			UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Acc, lblStart)
			UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Acc, lblEnd)
		End If
		
        IsPeriodFieldValid = Acc
	End Function

	''' <summary>
	''' Reads an 8-digit folder name as year (characters 1-4), month (5-6) and day (7-8).
	''' </summary>
	Private Function GetDateFromDir(ByRef Directory As String) As Date
		GetDateFromDir = DateSerial(VB.Left(Directory, 4), Mid(Directory, 5, 2), Microsoft.VisualBasic.Right(Directory, 2))
	End Function

	''' <summary>
	''' Asks for a period in the period dialog and, unless cancelled, copies it into the date fields
	''' and reloads.
	''' </summary>
	Private Sub cmdPeriod_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPeriod.Click
		Dim IsCanceled As New GBasic.GBBoolean
		Dim startDate As New GBasic.GBDate
		Dim endDate As New GBasic.GBDate

		UpgradeSupport.GUIGeskiGUIGlobal_definst.GUG.ShowPeriod(startDate, endDate, IsCanceled)
		If Not IsCanceled.Value Then
			Me.Refresh()
			Me.mskStartDate.Text = startDate.DateFormatString()
			Me.mskEndDate.Text = endDate.DateFormatString()
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			LoadAllFiles()
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub

	''' <summary>
	''' Applies the flat style and hides the CPATH column, which only getCurrentFile reads.
	''' </summary>
	Private Sub InitTDBGrid()
		GUI.GTDBGrid.SetFlatStyle(Me.TDBGrid)
		Me.TDBGrid.Splits(0).DisplayColumns(CPATH).Visible = False
	End Sub

	''' <summary>
	''' Counts non-overlapping matches, resuming the search after each one. "A-B-C-D.mdb" with "-"
	''' gives 3, "---" with "--" gives 1, and an empty substring gives 0.
	''' </summary>
	Public Function CountSubstring(ByRef Value As String, ByRef Substring As String, Optional ByRef Compare As CompareMethod = CompareMethod.Binary) As Integer
		Dim nb As Integer
		Dim i As Integer
		
		nb = 0
		If Substring <> "" Then
			i = InStr(1, Value, Substring, Compare)
			Do While i <> 0
				nb = nb + 1
				i = InStr(i + Len(Substring), Value, Substring, Compare)
			Loop 
		End If
		CountSubstring = nb
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ToolStripStatusLabelTurnOver.Visible = False
    End Sub
End Class
