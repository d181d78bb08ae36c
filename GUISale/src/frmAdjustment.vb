''' <summary>
''' Lists the company's cash states for the date picked in a calendar and lets the operator open one
''' as the current sale session, move it to another accounting date, or create an empty one. Load
''' binds the in-memory table X to the grid, fills translated texts through LoadMessage, sets up the
''' calendar, then calls LoadList and UpdateContext; every later date or row change repeats that
''' LoadList/UpdateContext pair. LoadList fills SCashStates and X, and UpdateContext enables buttons
''' by reading the selected grid row, comparing its status text with SAdj. cmdOk_Click runs a chain
''' of steps, each gated on the previous one succeeding, and closes the form with OK only if all of
''' them succeed.
''' </summary>
Friend Class frmAdjustment
	Inherits System.Windows.Forms.Form

    Private MDIKey As String

    ''' <summary>
    ''' In-memory table bound to List in Load. LoadList rewrites it, and the grid cells are then
    ''' read back through the column constants below.
    ''' </summary>
    Dim X As New GUI.GXArray

    ''' <summary>
    ''' Rebuilt on every LoadList call. Its Item is 1-based while grid rows are 0-based.
    ''' </summary>
    Dim SCashStates As GSale.GCollectionGSCashState

    ''' <summary>
    ''' Status texts written into the status column. UpdateContext compares the cell text with SAdj,
    ''' so LoadMessage must fill these before the first LoadList.
    ''' </summary>
    Private SAdj As String
    Private SNoAdj As String

    ''' <summary>
    ''' Column indexes used for both X and List. Their order must match the five types passed to
    ''' AddColumnsRange in Load, where index 3 is the Int32 position column.
    ''' </summary>
    Private Const CCASHIER As Short = 0
    Private Const CCASHDESKMODEL As Short = 1
    Private Const CCASHDESK As Short = 2
    Private Const CPOSITION As Short = 3
    Private Const CSTATUS As Short = 4

    Private SConfirm As String
    Private SConfirmTitle As String

    ''' <summary>
    ''' Passed to both SConfig.Init and SConfig.LoadSConfig in cmdOk_Click.
    ''' </summary>
    Private FileName As String

    Private SConfirmDate As String
    Private SConfirmTitleDate As String

    ''' <summary>
    ''' Set at the start of Load. Calendar Change events raised before that are ignored, so they
    ''' never call LoadList.
    ''' </summary>
    Private bComponentsLoaded As Boolean

    Private Enum ELabel
        EShiftSelection = 0
        ELClose = 1
        EAdj
        ENoAdj
        ECCASHIER
        ECCASHDESK
        ECCASHDESKMODEL
        ECPOSITION
        ECSTATUS
        EConfirm
        EConfirmTitle
        EchkInit
        EcmdChange
        EConfirmDate
        EConfirmTitleDate
        EcmdHelp
        EcmdOK
        EcmdCancel
        EcmdCreateEmpty
    End Enum

    ''' <summary>
    ''' Closes without setting DialogResult to OK, so the caller can tell this path apart from a
    ''' successful open.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Moves the selected cash state from the calendar date to a date chosen in
    ''' frmNewAccountingDate, after a confirmation. On success it reloads the grid.
    ''' </summary>
    Private Sub cmdChange_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChange.Click

        Dim CurrentAccountingDate As GBasic.GBDate
        Dim CompanyCode As GBasic.GBString
        Dim CashierCode As GBasic.GBString
        Dim CashDeskModelCode As GBasic.GBString
        Dim CashDeskCode As GBasic.GBString
        Dim PositionNumber As Short
        Dim TillDirectory As String
        Dim year As Short
        Dim month As Short
        Dim day As Short


        Dim GoodDate As Boolean

        CurrentAccountingDate = New GBasic.GBDate
        CompanyCode = New GBasic.GBString
        CashierCode = New GBasic.GBString
        CashDeskModelCode = New GBasic.GBString
        CashDeskCode = New GBasic.GBString

        GoodDate = True

        year = fpCalendar1.Year
        month = fpCalendar1.Month
        day = fpCalendar1.Day

        CurrentAccountingDate.Value = DateSerial(year, month, day)
        CompanyCode.Value = GGlobal.UI.CompanyCode.Value
        ' The key of the selected state is read from the current grid row, whose text is what
        ' UpdateContext checked before enabling this button.
        CashierCode.Value = List.Columns.Item(CCASHIER).Text
        CashDeskCode.Value = List.Columns.Item(CCASHDESK).Text
        CashDeskModelCode.Value = List.Columns.Item(CCASHDESKMODEL).Text
        PositionNumber = GBasicGBGlobal_definst.GB.StringToInteger(List.Columns.Item(CPOSITION).Text)

        ' Search for the Till directory
        TillDirectory = GBasicGBGlobal_definst.GB.GPath & "\DB\" & CompanyCode.Value & "\" & CurrentAccountingDate.DateFormatStringRevDB

        Dim UI As New frmNewAccountingDate
        UI.CalendarDate.Value = CurrentAccountingDate.Value
        UI.ShowDialog()

        ' When the dialog's cal flag is set, the dialog is disposed and nothing is changed.
        If UI.cal = True Then
            UI.Dispose()
            Exit Sub
        End If

        ' Any answer other than No continues.
        If GUI.GMessageBox.Question(SConfirmDate, SConfirmTitleDate, MsgBoxStyle.OkOnly) <> MsgBoxResult.No Then

            Cursor.Current = Cursors.WaitCursor

            ' If the chosen date equals the current one, no call is made and GoodDate stays True,
            ' so no error is shown.
            If Not CurrentAccountingDate.IsEgalTo(UI.NewDate) Then

                GoodDate = GSaleGSLGlobal_definst.GSL.ChangeAccountingDate(CompanyCode, CurrentAccountingDate, CashierCode, CashDeskModelCode, CashDeskCode, PositionNumber, UI.NewDate)

                If GoodDate = True Then
                    ' Dir on the path with a trailing backslash returns the first file name in
                    ' that folder. The folder is therefore deleted only when Dir finds no file
                    ' there, then the code pauses briefly.
                    If Dir(TillDirectory & "\") = "" Then
                        GBasicGBGlobal_definst.GB.DeleteAllDirectory(TillDirectory)
                        Call GBasicGBGlobal_definst.GB.FSystem.Sleep(100)
                    End If

                    ' Reloads the grid for the date still selected in the calendar, then
                    ' re-evaluates the buttons for whatever row is now current.
                    Call LoadList(CurrentAccountingDate)

                    Call UpdateContext()

                End If

            End If

            Cursor.Current = Cursors.Default

        End If

        ' GoodDate can only be False here after a failed ChangeAccountingDate, so the error text
        ' comes from GSL.Error.
        If Not GoodDate Then
            Call GUI.GErrorMessage.Display(GSaleGSLGlobal_definst.GSL.Error, True)
        End If

        UI.Dispose()

    End Sub

    ''' <summary>
    ''' Passes the calendar date to frmConnect. An OK result there also closes this form with OK;
    ''' any other result leaves it open.
    ''' </summary>
    Private Sub cmdCreateEmpty_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCreateEmpty.Click
        Dim CurrentAccountingDate As GBasic.GBDate

        CurrentAccountingDate = New GBasic.GBDate

        With Me.fpCalendar1
            CurrentAccountingDate.Value = DateSerial(.Year, .Month, .Day)
        End With

        Dim UI As New frmConnect

        If UI.ShowCreateCashState(CurrentAccountingDate.Value) = Windows.Forms.DialogResult.OK Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
        UI.Dispose()

    End Sub

    Private Sub CmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ' The window handle is passed as a 32-bit integer along with the help page name.
        GGlobal.UI.Help.DisplayTopic(Me.Handle.ToInt32, "GUIAdj_TillSituationChoice.htm")
    End Sub

    ''' <summary>
    ''' Opens the selected cash state as the session. Steps are chained on GoodDate: look up the
    ''' state, lock the database, optionally reinitialise it, find the cash desk model, load config
    ''' and tape, then connect the desk. Any failure shows an error, unlocks, and closes without OK.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim CashierCode As GBasic.GBString
        Dim CompanyCode As GBasic.GBString
        Dim CashDeskModelCode As GBasic.GBString
        Dim CashDeskCode As GBasic.GBString
        Dim Dico As New Collection
        Dim ListCashDesk As New Collection
        Dim ListCashier As New Collection
        Dim ListCashDeskModel As New Collection
        Dim PositionNumber As Short
        Dim CurrentAccountingDate As GBasic.GBDate
        Dim year As Short
        Dim month As Short
        Dim day As Short
        Dim GoodDate As Boolean
        Dim SCombo As Short
        Dim ConnectDone As Boolean
        Dim SaleFailed As Boolean

        GoodDate = True

        Me.Cursor = Cursors.WaitCursor
        ' A value of 1 means checked, which asks a Yes/No/Cancel question. Unchecked is treated as
        ' No, which skips reinitialisation. Cancel leaves the form open and does nothing.
        If chkInit.CheckState = 1 Then
            SCombo = GUI.GMessageBox.QuestionWithCancel(SConfirm, SConfirmTitle)
            Me.Cursor = Cursors.Default
        Else
            SCombo = MsgBoxResult.No
        End If
        If SCombo <> MsgBoxResult.Cancel Then

            CurrentAccountingDate = New GBasic.GBDate

            year = fpCalendar1.Year
            month = fpCalendar1.Month
            day = fpCalendar1.Day

            CurrentAccountingDate.Value = DateSerial(year, month, day)
            CompanyCode = New GBasic.GBString
            CashierCode = New GBasic.GBString
            CashDeskModelCode = New GBasic.GBString
            CashDeskCode = New GBasic.GBString

            CompanyCode.Value = GGlobal.UI.CompanyCode.Value
            CashierCode.Value = List.Columns.Item(CCASHIER).Text
            CashDeskCode.Value = List.Columns.Item(CCASHDESK).Text
            CashDeskModelCode.Value = List.Columns.Item(CCASHDESKMODEL).Text
            PositionNumber = GBasicGBGlobal_definst.GB.StringToInteger(List.Columns.Item(CPOSITION).Text)
            ' Later steps read the looked-up state through GSL.SCashState, for example its company
            ' and model codes.
            GoodDate = GSaleGSLGlobal_definst.GSL.GetSCashState(CompanyCode, CurrentAccountingDate, CashierCode, CashDeskModelCode, CashDeskCode, PositionNumber)

            If GoodDate Then
                ' The lock is attempted only after a successful lookup. The failure branch below
                ' always calls UnLockDatabase.
                GoodDate = GSaleGSLGlobal_definst.GSL.LockDatabase
            End If

            ' With Yes, the state is reinitialised, marked Closed and written back before the
            ' session continues.
            If GoodDate = True And SCombo = MsgBoxResult.Yes Then
                GoodDate = GSaleGSLGlobal_definst.GSL.GetInitSCashState(CompanyCode, CurrentAccountingDate, CashierCode, CashDeskModelCode, CashDeskCode, PositionNumber)
                If GoodDate Then
                    GSaleGSLGlobal_definst.GSL.SCashState.Status = GSale.GDeclaration.ECashStateStatus.CSSClosed
                    GoodDate = GSaleGSLGlobal_definst.GSL.SCashState.Update(True, False)
                End If
            End If
            ' Captured before the GData steps run, so the error branch can choose GSL.Error for
            ' GSale failures and GD.Error for everything after.
            SaleFailed = Not GoodDate

            If GoodDate Then
                GoodDate = GDataGDGlobal_definst.GD.FindCashDeskModel(GSaleGSLGlobal_definst.GSL.SCashState.CompanyCode, GSaleGSLGlobal_definst.GSL.SCashState.CashDeskModelCode, GGlobal.UI.CashDeskModel)
            End If

            If GoodDate Then

                ' FirstTransactionCode is set only when a next operation is found. GoodDate is
                ' then reassigned by SConfig.Init, so this search alone does not decide whether
                ' the open continues.
                GoodDate = GSaleGSLGlobal_definst.GSL.FindNextOperation(GGlobal.SOperation)

                If GoodDate Then
                    GGlobal.UI.FirstTransactionCode = GGlobal.SOperation.TransactionCode
                End If

                GoodDate = GGlobal.SConfig.Init(FileName)

                If GoodDate Then
                    GoodDate = GGlobal.SConfig.LoadSConfig(FileName)
                End If

                If GoodDate Then
                    GoodDate = GGlobal.MTape.Load()
                End If
            End If

            If GoodDate Then
                ' ConnectDone records whether this form connected the desk, so the failure branch
                ' disconnects only a connection it made.
                GoodDate = GGlobal.UI.CashDesk.Connect(GGlobal.UI.CashDeskModel, GGlobal.UI.Cashier.Code, 1)
                ConnectDone = GoodDate
            End If

            ' Both branches close the form. Only success sets DialogResult to OK for the caller.
            If GoodDate = True Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Me.Close()
            Else
                If SaleFailed Then
                    GUI.GErrorMessage.Display(GSaleGSLGlobal_definst.GSL.Error, True)
                Else
                    GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True)
                End If
                GSaleGSLGlobal_definst.GSL.UnLockDatabase()
                If ConnectDone Then
                    GGlobal.UI.CashDesk.Disconnect(1)
                End If
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Me.Close()
            End If

        End If

    End Sub

    ' Form Initialization
    Private Sub frmAdjustment_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Text = GGPLApplication_definst.GetApplicationTitle(GPLApplication.ApplicationEnum.GUISale)
        Me.Icon = GGPLApplication_definst.GetApplicationIcon(GPLApplication.ApplicationEnum.GUISale)

        bComponentsLoaded = True
        GUI.GTDBGrid.SetFlatStyle(Me.List)

        ' Five column types in the order of the column constants. The position column is Int32 to
        ' match PositionNumber stored by LoadList.
        X.AddColumnsRange(GetType(System.String), GetType(System.String), GetType(System.String), GetType(System.Int32), GetType(System.String))
        X.BindToGrid(List)

        ' Must precede LoadList, which writes SAdj or SNoAdj into the status column.
        Call LoadMessage()

        'DateMax is the biggest date
        fpCalendar1.DateMax = GDataGDGlobal_definst.GD.GDConfig.EndDate.DateFormatStringRevDB
        'DateMin is the lowest date
        fpCalendar1.DateMin = GDataGDGlobal_definst.GD.GDConfig.StartDate.DateFormatStringRevDB
        fpCalendar1.DisplayFormat = 2 'fpSHORT = 0,  fpWEEKPLANNER = 1,fpFULL = 2
        'Definitions of Elements
        'Section Month Year
        fpCalendar1.Element = 3 'esI_Year 
        fpCalendar1.ElementForeColor = Color.White
        fpCalendar1.ElementBackColor = System.Drawing.ColorTranslator.FromOle(RGB(7, 135, 167))
        fpCalendar1.Element = 1 'esI_Month
        fpCalendar1.ElementForeColor = Color.White
        fpCalendar1.ElementBackColor = System.Drawing.ColorTranslator.FromOle(RGB(7, 135, 167))
        fpCalendar1.Element = 4 'esI_DayNames
        fpCalendar1.ElementForeColor = Color.White
        fpCalendar1.ElementBackColor = System.Drawing.ColorTranslator.FromOle(RGB(7, 135, 167))
        'modify color of today into the calendar
        fpCalendar1.CurrentDate = Now
        fpCalendar1.Element = 6 'esI_DaySelected 
        ' Format "dd" yields a two-digit day, for example "07", which is converted to index 7 to
        ' mark today. The same Element 6 then Element 8 sequence is repeated in fpCalendar1_Change
        ' with the newly selected day.
        fpCalendar1.ElementIndex = Microsoft.VisualBasic.Compatibility.VB6.Format(Now, "dd")
        fpCalendar1.Element = 8
        fpCalendar1.ElementTextStyle = 4
        fpCalendar1.ElementTextWrap = True
        fpCalendar1.ElementForeColor = Color.Red

        ' The first listing uses today's date, then buttons are set for the first row.
        Call LoadList(New GBasic.GBDate(Today))
        Call UpdateContext()

    End Sub

    ''' <summary>
    ''' Fills the title, calendar names, grid captions, button texts and confirmation strings from
    ''' message group 33.
    ''' </summary>
    Private Sub LoadMessage()
        Dim i As Short

        Text = Text & " - " & GGlobal.MMessage.FindMessage(33, 0)

        ' Month i maps to EGUIMonthJanuary + i - 1, so i = 12 gives January + 11. This assumes the
        ' month labels are consecutive enum values.
        For i = 1 To 12
            fpCalendar1.LongMonthName(i) = GUIGUIGlobal_definst.GU.Translator.GetMonthLabel(GUI.GDeclaration.EGUIMonthLabel.EGUIMonthJanuary + i - 1)
        Next i
        ' The calendar's day index runs from 1 for Sunday to 7 for Saturday.
        fpCalendar1.LongDayName(1) = GUIGUIGlobal_definst.GU.Translator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.EGUISunday)
        fpCalendar1.LongDayName(2) = GUIGUIGlobal_definst.GU.Translator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.EGUIMonday)
        fpCalendar1.LongDayName(3) = GUIGUIGlobal_definst.GU.Translator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.EGUITuesday)
        fpCalendar1.LongDayName(4) = GUIGUIGlobal_definst.GU.Translator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.EGUIWednesday)
        fpCalendar1.LongDayName(5) = GUIGUIGlobal_definst.GU.Translator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.EGUIThursday)
        fpCalendar1.LongDayName(6) = GUIGUIGlobal_definst.GU.Translator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.EGUIFriday)
        fpCalendar1.LongDayName(7) = GUIGUIGlobal_definst.GU.Translator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.EGUISaturday)

        SAdj = GGlobal.MMessage.FindMessage(33, 2)
        SNoAdj = GGlobal.MMessage.FindMessage(33, 3)

        SConfirm = GGlobal.MMessage.FindMessage(33, 9)
        SConfirmTitle = GGlobal.MMessage.FindMessage(33, 10)

        List.Columns(CCASHIER).Caption = GGlobal.MMessage.FindMessage(33, 4)
        List.Columns(CCASHDESK).Caption = GGlobal.MMessage.FindMessage(33, 5)
        List.Columns(CCASHDESKMODEL).Caption = GGlobal.MMessage.FindMessage(33, 6)
        List.Columns(CPOSITION).Caption = GGlobal.MMessage.FindMessage(33, 7)
        List.Columns(CSTATUS).Caption = GGlobal.MMessage.FindMessage(33, 8)

        chkInit.Text = GGlobal.MMessage.FindMessage(33, 11)

        SConfirmDate = GGlobal.MMessage.FindMessage(33, 13)
        SConfirmTitleDate = GGlobal.MMessage.FindMessage(33, 14)

        cmdChange.Text = GGlobal.MMessage.FindMessage(33, 12)
        cmdHelp.Text = GGlobal.MMessage.FindMessage(33, 15)
        cmdCancel.Text = GGlobal.MMessage.FindMessage(33, 17)
        cmdOK.Text = GGlobal.MMessage.FindMessage(33, 16)
        cmdCreateEmpty.Text = GGlobal.MMessage.FindMessage(33, 18)

    End Sub

    Private Sub fpCalendar1_Change(ByVal sender As System.Object, ByVal eventArgs As AxCalObjXLib._DfpCalendarEvents_ChangeEvent) Handles fpCalendar1.Change
        Dim d As GBasic.GBDate

        d = New GBasic.GBDate

        If bComponentsLoaded Then

            ' The date comes from the event's new values, and the selected-day highlight is then
            ' moved to that day.
            d.Value = DateSerial(eventArgs.newYear, eventArgs.newMonth, eventArgs.newDay)

            fpCalendar1.Element = 6
            fpCalendar1.ElementIndex = eventArgs.newDay
            fpCalendar1.Element = 8
            fpCalendar1.ElementTextStyle = 4
            fpCalendar1.ElementTextWrap = True
            fpCalendar1.ElementForeColor = System.Drawing.Color.Red

            Call LoadList(d)
            Call UpdateContext()

        End If

    End Sub

    ''' <summary>
    ''' Replaces SCashStates and the grid with the states found for date d, skipping cash-up and
    ''' management states.
    ''' </summary>
    Private Sub LoadList(ByVal d As GBasic.GBDate)

        Dim i As Integer
        Dim good As Boolean
        Dim SCashState As GSale.GSCashState
        Dim [Error] As String

        [Error] = ""
        Me.Cursor = Cursors.WaitCursor
        SCashStates = New GSale.GCollectionGSCashState
        ' A fresh object is created before each search call, so the states already added are not
        ' overwritten by the next result.
        SCashState = New GSale.GSCashState

        good = GSaleGSLGlobal_definst.GSL.FindFirstSCashStateWithDate(GGlobal.UI.CompanyCode, d, True, [Error], SCashState)

        If good Then
            While good
                ' A state is kept only when neither the CSSCashUp bit nor the CSSManagement bit is
                ' set. For example, CSSAdjust alone is kept, while CSSAdjust combined with
                ' CSSCashUp is dropped.
                If ((SCashState.Status And GSale.GDeclaration.ECashStateStatus.CSSCashUp) <> GSale.GDeclaration.ECashStateStatus.CSSCashUp) And ((SCashState.Status And GSale.GDeclaration.ECashStateStatus.CSSManagement) <> GSale.GDeclaration.ECashStateStatus.CSSManagement) Then
                    ' Entries are keyed by InternalRef.Value.
                    SCashStates.Add(SCashState, SCashState.InternalRef.Value)
                End If
                SCashState = New GSale.GSCashState
                good = GSaleGSLGlobal_definst.GSL.FindNextSCashStateWithDate(GGlobal.UI.CompanyCode, d, True, [Error], SCashState)
            End While
        End If

        ' Called once the search ends, whether or not anything was found.
        GSaleGSLGlobal_definst.GSL.DisconnectSCashState()

        X.Clear()
        ' With no states the grid has zero rows. UpdateContext then finds an empty cash desk cell
        ' and disables the actions.
        X.NumberOfRows = SCashStates.Count

        ' Grid row i takes collection Item(i + 1), so row 0 shows the first state found.
        For i = 0 To SCashStates.Count - 1
            X.Value(i, CCASHIER) = SCashStates.Item(i + 1).UserCode.Value
            X.Value(i, CCASHDESK) = SCashStates.Item(i + 1).CashDeskCode.Value
            X.Value(i, CCASHDESKMODEL) = SCashStates.Item(i + 1).CashDeskModelCode.Value
            X.Value(i, CPOSITION) = SCashStates.Item(i + 1).PositionNumber

            ' The bitwise And is non-zero when the CSSAdjust bit is set, and VB treats that as
            ' True.
            If SCashStates.Item(i + 1).Status And GSale.GDeclaration.ECashStateStatus.CSSAdjust Then
                X.Value(i, CSTATUS) = SAdj
            Else
                X.Value(i, CSTATUS) = SNoAdj
            End If

        Next

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Clears chkInit on every row or date change, so a reinit choice never carries over to another
    ''' state.
    ''' </summary>
    Private Sub UpdateContext()

        chkInit.CheckState = System.Windows.Forms.CheckState.Unchecked

        ' An empty cash desk cell means the grid has no current state, so every action that reads
        ' the row is disabled.
        If List.Columns(CCASHDESK).Text = "" Then
            cmdOK.Enabled = False
            cmdChange.Enabled = False
            chkInit.Enabled = False
            Exit Sub
        End If

        ' Reinitialisation is offered only for rows whose status text equals SAdj.
        If List.Columns(CSTATUS).Text = SAdj Then
            chkInit.Enabled = True
        Else
            chkInit.Enabled = False
        End If

        cmdOK.Enabled = True

        ' Changing the date also needs the cashier's "SAdjUpdateDate" right, checked again each
        ' time the row changes.
        If GGlobal.UI.Cashier.Allow("SAdjUpdateDate") Then
            cmdChange.Enabled = True
        Else
            cmdChange.Enabled = False
        End If


    End Sub

  
    Private Sub List_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles List.Click
        UpdateContext()
    End Sub

    Private Sub List_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles List.DoubleClick
        ' Acts only when OK is enabled, which means a row with a cash desk is current.
        If cmdOK.Enabled Then
            cmdOK.PerformClick()
        End If

    End Sub

    Private Sub List_RowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles List.RowColChange
        Call UpdateContext()
    End Sub
End Class
