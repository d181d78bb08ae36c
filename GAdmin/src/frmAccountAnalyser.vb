' Lists one company's CashState records for a chosen accounting period, checks each record, and
' opens a detail form for the selected row. On load it fills lstDates with the distinct accounting
' dates, sets up the period boxes, and configures the grid. Picking a date or pressing Refresh
' turns the period into a range of whole days, then LoadGridCS rebuilds the XCS array that is
' bound to TDBGridCS. LoadGridCS flags rows through AddError, which also counts critical errors in
' nbErr to decide whether the error panel is shown. CompanyCode must be set before the form loads,
' because both queries and the file path check use it.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports C1.Win.C1TrueDBGrid

Friend Class frmAccountAnalyser
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Used in the SQL filters and the database file path, and handed to the detail form in
	''' cmdCSAnalyse_Click.
	''' </summary>
	Public CompanyCode As GBasic.GBString
	
	''' <summary>
	''' These values are compared with the BALANCE_CTYPE cell of each XBALANCE row in
	''' TDBGridBalance_FetchCellStyle to pick row colours.
	''' </summary>
	Private Enum EBalanceType
		EBTPayment = 0
		EBTSale = 1
        EBTVoucher = 2
    End Enum

    '===== Les constantes =====
    '===== XBALANCE =====
    Private XBALANCE As GUI.GXArray

    ''' <summary>
    ''' Column indexes into XBALANCE; BALANCE_NBCOL is the column count, not a column.
    ''' </summary>
    Private Const BALANCE_CSTATE As Short = 0
    Private Const BALANCE_CTYPE As Short = 1
    Private Const BALANCE_CTITLE As Short = 2
    Private Const BALANCE_CCONTRACT As Short = 3
    Private Const BALANCE_CNOCONTRACT As Short = 4
    Private Const BALANCE_CTOTAL As Short = 5
    Private Const BALANCE_CCOMMENT As Short = 6
    Private Const BALANCE_NBCOL As Short = 7

    ''' <summary>
    ''' Row indexes into XBALANCE; TDBGridBalance_FetchCellStyle tests BALANCE_RPAYMENT so that only
    ''' the first payment row gets the payment colour.
    ''' </summary>
    Private Const BALANCE_RPAYMENT As Short = 0
    Private Const BALANCE_RTERM As Short = 1
    Private Const BALANCE_RCASH As Short = 2
    Private Const BALANCE_RDIFF As Short = 3
    Private Const BALANCE_RSALE As Short = 4
    Private Const BALANCE_RVOUCHER As Short = 5
    Private Const BALANCE_NBROW As Short = 6
	
	'===== XCS =====
    Private XCS As GUI.GXArray

    ''' <summary>
    ''' Column indexes into XCS. XCS is bound to TDBGridCS and InitGridCS styles the grid columns by
    ''' the same numbers, so this order must match the grid's column layout.
    ''' </summary>
    Private Const CS_CIREF As Short = 0
    Private Const CS_CSTATE As Short = 1
    Private Const CS_CERRLEVEL As Short = 2
    Private Const CS_CTITLE As Short = 3
    Private Const CS_CADATE As Short = 4
    Private Const CS_CSTATUS As Short = 5
    Private Const CS_CCOMMENT As Short = 6
    Private Const CS_NBCOL As Short = 7

    '===== STATUSBAR =====
    Private COLOR_SALE As System.Drawing.Color
    Private COLOR_PAYMENT As System.Drawing.Color
    Private COLOR_VOUCHER As System.Drawing.Color
    ''' <summary>
    ''' Index into StatusBar.Panels; LoadGridCS clears the STATUS_MSG panel after loading.
    ''' </summary>
    Private Const STATUS_MSG As Short = 0
    Private Const STATUS_ERR As Short = 1
    
    '===== Error counter =====
    Private nbErr As Short

    '===== Period =====
    Private StartDate As New GBasic.GBDate
    Private EndDate As New GBasic.GBDate
		
	'=========================================================================
	' Definition des types
	'=========================================================================
	
	Private Enum EErrLevel
		ELevelNone = 0
		ELevelWarning = 1
		ELevelCritical = 2
	End Enum
	
	''' <summary>
	''' Each value doubles as the message number passed to MMessage.FindMessage(8, ...) when
	''' AddError builds a row's comment.
	''' </summary>
	Private Enum EState
		EErrNone = 0
		EErrTermAmount = 1
		EErrVoucherAmount = 2
		ErrBalanceDiff = 3
        EErrFileNotFound = 4
        EErrInvalidStatus = 5
    End Enum
	
	''' <summary>
	''' Message numbers looked up under EFormID.EAn_AccountAnalyser for captions and column headers.
	''' </summary>
	Private Enum EfrmAccountAnalyser
		ETitle = 0
		EcmdRefresh = 1
		EcmdCSAnalyse = 2
		EPaymentCalculating = 3
		ESaleCalculating = 4
		EVoucherCalculating = 5
		ECS_CSTATUS = 6
		ECS_CADATE = 7
		ECS_CTITLE = 8
		ECS_CCOMMENT = 9
		EBALANCE_CCONTRACT = 10
		EBALANCE_CNOCONTRACT = 11
		EBALANCE_CTOTAL = 12
		EBALANCE_CCOMMENT = 13
		ElblStartDate = 14
		ElblEndDate = 15
	End Enum
	
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	
	Private Sub LoadMessage()
		
		'Load caption and message string from Messages.MSG file
		
		Me.Text = MMessage.FindMessage(EFormID.EAn_AccountAnalyser, EfrmAccountAnalyser.ETitle)
		cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDcmdClose)
		cmdRefresh.Text = MMessage.FindMessage(EFormID.EAn_AccountAnalyser, EfrmAccountAnalyser.EcmdRefresh)
		cmdCSAnalyse.Text = MMessage.FindMessage(EFormID.EAn_AccountAnalyser, EfrmAccountAnalyser.EcmdCSAnalyse)
		lblStartDate.Text = MMessage.FindMessage(EFormID.EAn_AccountAnalyser, EfrmAccountAnalyser.ElblStartDate)
		lblEndDate.Text = MMessage.FindMessage(EFormID.EAn_AccountAnalyser, EfrmAccountAnalyser.ElblEndDate)
		
	End Sub
	
	''' <summary>
	''' Passes the trimmed internal reference of the current grid row, and the same CompanyCode
	''' object, to a modal detail form. The wait cursor stays until that dialog closes and is
	''' disposed.
	''' </summary>
	Private Sub cmdCSAnalyse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCSAnalyse.Click
		Dim frmDetail As New frmCSAnalyserDetail
		Dim CSIRef As New GBasic.GBString
		
		Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		CSIRef.Value = Trim(TDBGridCS.Columns(CS_CIREF).Text)
		frmDetail.CompanyCode = CompanyCode
		frmDetail.CSIRef = CSIRef
		frmDetail.Icon = Me.Icon
		frmDetail.ShowDialog()
		frmDetail.Dispose()
		
		Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
    End Sub

    Private Sub cmdPeriod_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPeriod.Click
        Dim Cancel As GBasic.GBBoolean
        Cancel = New GBasic.GBBoolean

        ' ShowPeriod receives StartDate, EndDate and Cancel; the boxes are rewritten from
        ' StartDate and EndDate only when Cancel comes back false.
        Call UpgradeSupport.GUIGeskiGUIGlobal_definst.GUG.ShowPeriod(StartDate, EndDate, Cancel)
        If Not Cancel.Value Then
            mskStartDate.Text = StartDate.DateFormatString
            mskEndDate.Text = EndDate.DateFormatString
        End If
    End Sub

    Private Sub cmdRefresh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRefresh.Click
        Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' CDate throws on text it cannot parse; the button is only enabled while UpdateContext
        ' judges both boxes valid.
        StartDate.Value = CDate(mskStartDate.Text)
        EndDate.Value = CDate(mskEndDate.Text)
        ' Adding a day and then removing a second turns midnight of the end day into 23:59:59 of
        ' that day, so records stamped later that day pass the <= test.
        EndDate.Value = DateAdd(VB.DateInterval.Day, 1, EndDate.Value)
        EndDate.Value = DateAdd(VB.DateInterval.Second, -1, EndDate.Value)

        ' Must be cleared before LoadGridCS, because AddError only increments it.
        nbErr = 0

        '=== Clear status bar ===
        SetPanelVisible(Me.StatusBarPanel2, False)

        Call LoadGridCS()

        SetPanelVisible(Me.StatusBarPanel2, (nbErr > 0))

        ' The detail form needs a selected row, so the button stays disabled when the grid is
        ' empty.
        cmdCSAnalyse.Enabled = (Me.TDBGridCS.VisibleRows > 0)

        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub frmAccountAnalyser_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        COLOR_SALE = System.Drawing.Color.FromArgb(CType(98, Byte), CType(98, Byte), CType(255, Byte))
        COLOR_PAYMENT = System.Drawing.Color.FromArgb(CType(167, Byte), CType(11, Byte), CType(151, Byte))
        COLOR_VOUCHER = System.Drawing.Color.FromArgb(CType(90, Byte), CType(200, Byte), CType(90, Byte))

        Call InitGridCS()

        Call LoadDates()
        ' Errors raised while formatting the two period dates are ignored so the form still opens.
        ' Setting the boxes also raises their Change events.
        On Error Resume Next
        mskStartDate.Text = StartDate.DateFormatString()
        mskEndDate.Text = EndDate.DateFormatString()
        On Error GoTo 0

        SetPanelVisible(Me.StatusBarPanel2, False)

        ' Runs after the boxes are filled so cmdRefresh's enabled state matches their contents.
        Call UpdateContext()
        Call LoadMessage()
    End Sub

    ''' <summary>
    ''' Adds or removes the panel from the status bar rather than hiding it. The Contains checks
    ''' make repeated calls with the same value do nothing instead of adding a duplicate or removing
    ''' a missing panel.
    ''' </summary>
    Private Sub SetPanelVisible(ByVal Panel As System.Windows.Forms.StatusBarPanel, ByVal Visible As Boolean)
        If Visible And Not (StatusBar.Panels.Contains(Panel)) Then
            StatusBar.Panels.Add(Panel)
        ElseIf Not Visible And StatusBar.Panels.Contains(Panel) Then
            StatusBar.Panels.Remove(Panel)
        End If
    End Sub

    Private Sub lstDates_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstDates.DoubleClick
        If cmdRefresh.Enabled Then
            Call cmdRefresh_Click(cmdRefresh, New System.EventArgs())
        End If
    End Sub

    Private Sub mskEndDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskEndDate.Change
        Call UpdateContext()
    End Sub

    Private Sub mskStartDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskStartDate.Change
        Call UpdateContext()
    End Sub

    ''' <summary>
    ''' Colours each XBALANCE row by its type cell. Payment rows are coloured only on row
    ''' BALANCE_RPAYMENT, and any other type falls back to black on white.
    ''' </summary>
    Private Sub TDBGridBalance_FetchCellStyle(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs)
        Dim i As Short = eventArgs.Row

        Select Case XBALANCE.Value(i, BALANCE_CTYPE)
            Case EBalanceType.EBTSale
                eventArgs.CellStyle.BackColor = COLOR_SALE
                eventArgs.CellStyle.ForeColor = System.Drawing.Color.White
            Case EBalanceType.EBTPayment
                If i = BALANCE_RPAYMENT Then
                    eventArgs.CellStyle.BackColor = COLOR_PAYMENT
                    eventArgs.CellStyle.ForeColor = System.Drawing.Color.White
                Else
                    eventArgs.CellStyle.BackColor = System.Drawing.Color.White
                    eventArgs.CellStyle.ForeColor = System.Drawing.Color.Black
                End If
            Case EBalanceType.EBTVoucher
                eventArgs.CellStyle.BackColor = COLOR_VOUCHER
                eventArgs.CellStyle.ForeColor = System.Drawing.Color.White
            Case Else
                eventArgs.CellStyle.BackColor = System.Drawing.Color.White
                eventArgs.CellStyle.ForeColor = System.Drawing.Color.Black
        End Select
    End Sub

    ''' <summary>
    ''' Fills lstDates with distinct accounting dates, newest first. Each entry is shaped with "####
    ''' ## ##", and lstDates_SelectedIndexChanged reads that text back by position. If the query
    ''' fails, the list stays empty.
    ''' </summary>
    Private Sub LoadDates()
        Dim ADate As GBasic.GBDate
        Dim rs As GBasic.GMDBResultSet
        Dim q As String

        rs = Nothing
        ADate = New GBasic.GBDate

        q = "SELECT DISTINCT CS.AccountingDate"
        q = q + " FROM CashState as CS"
        q = q & " WHERE CS.CompanyCode" & CompanyCode.VBtoSQLEgal
        q = q + " ORDER BY CS.AccountingDate DESC"

        If GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(q, rs) Then
            While Not rs.EOF
                ADate.SQLToVB(rs.rdoColumns("AccountingDate"))
                lstDates.Items.Add(VB6.Format(ADate.DateFormatStringRevDB, "#### ## ##"))
                rs.MoveNext()
            End While
        End If
    End Sub

    ''' <summary>
    ''' Puts the chosen date in both boxes, so the refresh covers exactly that one day.
    ''' </summary>
    Private Sub lstDates_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstDates.SelectedIndexChanged
        Dim ADateS As String
        Dim ADate As GBasic.GBDate

        ADate = New GBasic.GBDate

        ADateS = Trim(VB6.GetItemString(lstDates, lstDates.SelectedIndex))
        ' Reads the year from the first four characters, the month from characters 6-7 and the day
        ' from the last two, which matches the "#### ## ##" layout written by LoadDates.
        ADateS = DateSerial(CType(VB.Left(ADateS, 4), Integer), CType(Mid(ADateS, 6, 2), Integer), CType(VB.Right(ADateS, 2), Integer))

        ADate.Value = ADateS
        mskStartDate.Text = ADate.DateFormatString
        mskEndDate.Text = ADate.DateFormatString

        ' Makes Enter trigger Refresh from here on.
        VB6.SetDefault(cmdRefresh, True)

        If cmdRefresh.Enabled Then
            cmdRefresh_Click(cmdRefresh, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Called on every Change of either date box, so the button follows each keystroke.
    ''' </summary>
    Private Sub UpdateContext()
        '=== Refresh only if the period is valid ===
        cmdRefresh.Enabled = GUIGUIGlobal_definst.GU.IsPeriodFieldValid(mskStartDate.Text, mskEndDate.Text, Me.lblStartDate, Me.lblEndDate)
    End Sub

    ''' <summary>
    ''' Sets captions from the message file and fixed widths. ExtendRightColumn lets the comment
    ''' column fill the remaining width, which is why resizing that column is turned off.
    ''' FetchRowStyles enables the per-row colouring in TDBGridCS_FetchRowStyleEvent.
    ''' </summary>
    Private Sub InitGridCS()
        Call GUI.GTDBGrid.SetFlatStyle(TDBGridCS)

        With Me.TDBGridCS
            .Columns(CS_CSTATUS).Caption = MMessage.FindMessage(EFormID.EAn_AccountAnalyser, EfrmAccountAnalyser.ECS_CSTATUS)
            TDBGridCS.Splits(0).DisplayColumns(CS_CSTATUS).Style.HorizontalAlignment = AlignHorzEnum.Far
            TDBGridCS.Splits(0).DisplayColumns(CS_CSTATUS).Width = 40

            .Columns(CS_CADATE).Caption = MMessage.FindMessage(EFormID.EAn_AccountAnalyser, EfrmAccountAnalyser.ECS_CADATE)
            TDBGridCS.Splits(0).DisplayColumns(CS_CADATE).Width = 66

            .Columns(CS_CTITLE).Caption = MMessage.FindMessage(EFormID.EAn_AccountAnalyser, EfrmAccountAnalyser.ECS_CTITLE)
            TDBGridCS.Splits(0).DisplayColumns(CS_CTITLE).Style.HorizontalAlignment = AlignHorzEnum.Near
            TDBGridCS.Splits(0).DisplayColumns(CS_CTITLE).Width = 150

            .Columns(CS_CCOMMENT).Caption = MMessage.FindMessage(EFormID.EAn_AccountAnalyser, EfrmAccountAnalyser.ECS_CCOMMENT)
            .ExtendRightColumn = True
            TDBGridCS.Splits(0).DisplayColumns(CS_CCOMMENT).AllowSizing = False

            .Splits(0).FetchRowStyles = True
        End With
    End Sub

    Private Sub LoadGridCS()
        Dim SQLqy As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim nbRow As Integer
        Dim i As Integer
        Dim ADate As GBasic.GBDate
        Dim IRef As String

        ADate = New GBasic.GBDate

        XCS = New GUI.GXArray
        ' nbRow is still zero here, so XCS is bound as an empty array and the grid shows no rows
        ' if the query fails.
        XCS.Redim(0, nbRow - 1, 0, CS_NBCOL - 1)
        XCS.BindToGrid(Me.TDBGridCS)

        SQLqy = "SELECT *"
        SQLqy = SQLqy & " FROM CashState as CS"
        SQLqy = SQLqy & " WHERE CS.CompanyCode" & CompanyCode.VBtoSQLEgal
        SQLqy = SQLqy & " AND CS.AccountingDate >= " & StartDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
        SQLqy = SQLqy & " AND CS.AccountingDate <= " & EndDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
        SQLqy = SQLqy & " ORDER BY CS.AccountingDate, CS.CashDeskModelCode, CS.CashDeskCode, CS.UserCode"

        ' The query also returns the row count, which is used to resize XCS before filling it.
        If GAccountGAGlobal_definst.GA.ExecuteQueryWithResult(SQLqy, rs, nbRow) Then
            XCS.Redim(0, nbRow - 1, 0, CS_NBCOL - 1)

            While Not rs.EOF
                ' Joins five key fields with hyphens to make the row title; the same string names
                ' the record's database file below.
                IRef = Trim(rs.rdoColumns("CompanyCode").Value) & "-" & Trim(rs.rdoColumns("UserCode").Value) & "-" & Trim(rs.rdoColumns("CashDeskModelCode").Value) & "-" & Trim(rs.rdoColumns("CashDeskCode").Value) & "-" & Trim(rs.rdoColumns("PositionNumber").Value)

                ADate.SQLToVB(rs.rdoColumns("AccountingDate"))

                XCS.Value(i, CS_CIREF) = Trim(rs.rdoColumns("InternalRef").Value)
                XCS.Value(i, CS_CERRLEVEL) = EErrLevel.ELevelNone
                XCS.Value(i, CS_CSTATE) = EState.EErrNone
                XCS.Value(i, CS_CTITLE) = IRef
                XCS.Value(i, CS_CADATE) = ADate.DateFormatString
                XCS.Value(i, CS_CSTATUS) = Trim(rs.rdoColumns("Status").Value)

                ' Dir returns an empty string when GPath\DB\<company>\<date>\<title>.mdb does not
                ' exist, and that is only a warning.
                If Dir(GBasicGBGlobal_definst.GB.GPath & "\DB\" & CompanyCode.Value & "\" & ADate.DateFormatStringRevDB & "\" & IRef & ".mdb", FileAttribute.Normal) = "" Then
                    Call AddError(EState.EErrFileNotFound, i, EErrLevel.ELevelWarning)
                End If

                ' Bit 8 of Status must be set. For example, status 12 passes (12 And 8 = 8), while
                ' status 5 gives 0 and is flagged as critical.
                If (CShort(rs.rdoColumns("Status").Value) And 8) <> 8 Then
                    Call AddError(EState.EErrInvalidStatus, i, EErrLevel.ELevelCritical)
                End If

                i = i + 1

                rs.MoveNext()
            End While
        End If

        StatusBar.Panels.Item(STATUS_MSG).Text = ""

        Me.TDBGridCS.Refresh()
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' The level and comment are replaced only when the row has no error yet or the new level is
    ''' higher, but State always takes the latest value. For example, a file-not-found warning
    ''' followed by an invalid-status critical error ends up critical with the invalid-status
    ''' comment. Only critical calls count toward nbErr.
    ''' </summary>
    Private Sub AddError(ByRef State As EState, ByRef i As Integer, ByRef Level As EErrLevel, Optional ByRef Comment As String = "")
        If (XCS.Value(i, CS_CSTATE) = CStr(EState.EErrNone) Or (Level > XCS.Value(i, CS_CERRLEVEL))) Then
            XCS.Value(i, CS_CERRLEVEL) = Level
            XCS.Value(i, CS_CCOMMENT) = (MMessage.FindMessage(8, State) & Comment)
        End If

        XCS.Value(i, CS_CSTATE) = State

        If (Level >= EErrLevel.ELevelCritical) Then
            nbErr = nbErr + 1
        End If
    End Sub

    ''' <summary>
    ''' Rows with any error state are drawn blue for warnings and red otherwise; rows with no error
    ''' keep the default style.
    ''' </summary>
    Private Sub TDBGridCS_FetchRowStyleEvent(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs)
        Dim i As Short = eventArgs.Row

        If XCS.Value(i, CS_CSTATE) <> EState.EErrNone Then
            If XCS.Value(i, CS_CERRLEVEL) = EErrLevel.ELevelWarning Then
                eventArgs.CellStyle.ForeColor = System.Drawing.Color.Blue
            Else
                eventArgs.CellStyle.ForeColor = System.Drawing.Color.Red
            End If
        End If
    End Sub

    ''' <summary>
    ''' While the grid has focus, Enter opens the detail form instead of refreshing.
    ''' </summary>
    Private Sub TDBGridCS_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        VB6.SetDefault(cmdCSAnalyse, True)
    End Sub

    ''' <summary>
    ''' Double-clicking a row opens its details only when the detail button is enabled, i.e. the
    ''' grid has rows.
    ''' </summary>
    Private Sub TDBGridCS_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TDBGridCS.DoubleClick
        If Me.cmdCSAnalyse.Enabled Then
            Call cmdCSAnalyse_Click(cmdCSAnalyse, New System.EventArgs())
        End If
    End Sub

End Class
