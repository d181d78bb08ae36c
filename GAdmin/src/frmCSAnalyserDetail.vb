' Checks one control sheet's operations and shows them in a grid, one row per operation, with the
' errors found marked in red and explained in the last column. LoadGrid runs two passes over the
' same operations. AnalyseDesc reads them newest first, fills the shared array X and checks each
' row's fields and each transaction's balance. AnalyseAsc then reads them oldest first and walks
' the same rows from the bottom up, checking that linked operations agree. Operations come from a
' file through DAO when CSIRef is Nothing, or otherwise from the cash state tables. The counters
' nbOp and nbErr, which both passes update, then drive the status bar and the error navigation
' buttons.
Option Strict Off
Option Explicit On

Imports GData
Imports GSale
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmCSAnalyserDetail
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Used only by the file-source query, to keep the SOperation rows of this company.
    ''' </summary>
    Public CompanyCode As GBasic.GBString
    ''' <summary>
    ''' Identifies the cash state to load from the database; leaving it Nothing makes CSFromFile
    ''' return True and switches every query to the file source.
    ''' </summary>
    Public CSIRef As GBasic.GBString

    ''' <summary>
    ''' Backing store for the grid, bound to TDBGrid in AnalyseDesc; the hidden index, state and
    ''' operation-type columns are read back from it for navigation and cell styling.
    ''' </summary>
    Private X As GUI.GXArray
    Private nbLine As Integer
    '
    'Grid columns
    '
    Private Const CINDEX As Short = 0
    ''' <summary>
    ''' Holds the EState value of the row's latest error, or EErrNone; the navigation buttons and
    ''' FetchCellStyle test this column to find error rows.
    ''' </summary>
    Private Const CSTATE As Short = 1
    ''' <summary>
    ''' Holds the raw EOperation value, so styling can tell transaction header rows from operations.
    ''' </summary>
    Private Const COPTYPE As Short = 2
    Private Const CIREF As Short = 3
    Private Const CDISPLAYTYPE As Short = 4
    Private Const CQUANTITY As Short = 5
    Private Const CTICKETCODE As Short = 6
    Private Const CTRANSACTION As Short = 7
    Private Const CPRICEGROUP As Short = 8
    Private Const CAMOUNT As Short = 9
    ''' <summary>
    ''' Last column, so it is also the bound of the FetchStyle loop in InitGrid; X.Redim calls pass
    ''' 10 as the last column index, i.e. NBCOL - 1.
    ''' </summary>
    Private Const CCOMMENT As Short = 10
    '
    'Total of columns for operations
    '
    Private Const NBCOL As Short = 11

    '
    'Panels of StatusBar
    '
    Private Const PANELNBOP As Short = 1
    Private Const PANELPICERR As Short = 2
    Private Const PANELERROR As Short = 3

    '
    'ERROR STATE ENUM
    '
    Private Enum EState
        ''' <summary>
        ''' Each value is also the message index in message table 5 that AddError reads, so
        ''' numbering must stay in step with that table.
        ''' </summary>
        EErrNone = 0
        EErrMainCurrencyCodeMissing = 1
        EErrLastTransaction = 2
        EErrBalance = 3
        EErrCCCode = 4
        EErrMainLinkTicket = 5
        EErrFirstTransaction = 6
        EErrTransactionCode = 7
        EErrPaymentTypeMissing = 8
        EErrTicketCodeMissing = 9
        EErrClientMissing = 10
        EErrPriceGroupeCodeMissing = 11
        EErrCurrencyCodeMissing = 12
        EErrInvalidMinUnitUsage = 13
        EErrInvalidMinUnitValue = 14
        ErrTermPaymentWithoutCC = 15
        ErrInvalidLinkQuantity = 16
        ErrTicketNotFoundInInventory = 17
        ErrPriceGroupNotFoundInInventory = 18
        ErrPaymentTypeNotFoundInInventory = 19
        ErrCompanyCodeMissing = 20
        ErrCurrencyNotFoundInInventory = 21
        ErrOrderCodeMissing = 22
        ErrContractCustomerNotFoundInInventory = 23
        ErrInvalidAmounts = 24
    End Enum

    '
    'ERROR MESSAGE ENUM
    '
    Private Enum EfrmCSAnalyserDetail
        ''' <summary>
        ''' Indexes message table 6, which supplies this form's captions and texts.
        ''' </summary>
        ETitle = 0
        EErrFound = 1
        EcmdNextErr = 2
        EcmdPreviousErr = 3
        ETransaction = 4
        ECCOMMENT = 5
        ECAmount = 6
        ECIRef = 7
        ERequired = 8
        ECPriceGroup = 9
        ECQuantity = 10
        EchkCheckInventory = 11
    End Enum

    ''' <summary>
    ''' Open recordset for the file source, filled by FindFirstSOperationDAO and read through
    ''' GetResult.
    ''' </summary>
    Private resultDAO As DAO.Recordset
    ''' <summary>
    ''' Open result set for the database source; FindNextSOperation counts rows only for this type.
    ''' </summary>
    Private resultRDO As GBasic.GMDBResultSet
    ''' <summary>
    ''' Set once LoadGrid finishes, so Activated runs the analysis only the first time.
    ''' </summary>
    Private GridLoaded As Boolean
    ''' <summary>
    ''' Number of grid rows, counting both operations read and inserted transaction header rows; the
    ''' query functions and FindNextSOperation also write it, so AnalyseAsc saves and restores it.
    ''' </summary>
    Private nbOp As Integer
    ''' <summary>
    ''' Counts AddError calls across both passes, so one row with two errors adds 2.
    ''' </summary>
    Private nbErr As Short

    '
    'Transaction Message
    '
    Private MTransaction As String

    '
    'Icon displayed in status bar
    '
    Private hIconError As System.Drawing.Icon

    'InitGrid
    '
    'Set the grid style
    '
    Private Sub InitGrid()
        ' CINDEX, CSTATE and COPTYPE are hidden below but their values stay in X for the
        ' navigation and styling code.
        GUI.GTDBGrid.SetFlatStyle(TDBGrid)
        TDBGrid.Splits(0).DisplayColumns(CINDEX).Visible = False
        TDBGrid.Splits(0).DisplayColumns(CSTATE).Visible = False
        TDBGrid.Splits(0).DisplayColumns(COPTYPE).Visible = False
        'Ticket count
        TDBGrid.Splits(0).DisplayColumns(CQUANTITY).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
        TDBGrid.Splits(0).DisplayColumns(CPRICEGROUP).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
        TDBGrid.Splits(0).DisplayColumns(CAMOUNT).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
        'Operation type
        TDBGrid.Splits(0).DisplayColumns(CDISPLAYTYPE).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
        TDBGrid.Splits(0).DisplayColumns(CTICKETCODE).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
        TDBGrid.Splits(0).DisplayColumns(CPRICEGROUP).HeadingStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
        TDBGrid.Splits(0).DisplayColumns(CQUANTITY).HeadingStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
        TDBGrid.Splits(0).DisplayColumns(CIREF).Width = 26
        TDBGrid.Splits(0).DisplayColumns(CQUANTITY).Width = 23
        TDBGrid.Splits(0).DisplayColumns(CTICKETCODE).Width = 41
        TDBGrid.Splits(0).DisplayColumns(CTRANSACTION).Width = 193
        TDBGrid.Splits(0).DisplayColumns(CPRICEGROUP).Width = 41
        TDBGrid.Splits(0).DisplayColumns(CAMOUNT).Width = 67
        TDBGrid.Splits(0).DisplayColumns(CDISPLAYTYPE).Width = 23
        TDBGrid.Columns(CIREF).Caption = MMessage.FindMessage(6, EfrmCSAnalyserDetail.ECIRef)
        TDBGrid.Columns(CAMOUNT).Caption = MMessage.FindMessage(6, EfrmCSAnalyserDetail.ECAmount)
        TDBGrid.Columns(CCOMMENT).Caption = MMessage.FindMessage(6, EfrmCSAnalyserDetail.ECCOMMENT)
        TDBGrid.Columns(CPRICEGROUP).Caption = MMessage.FindMessage(6, EfrmCSAnalyserDetail.ECPriceGroup)
        TDBGrid.Columns(CQUANTITY).Caption = MMessage.FindMessage(6, EfrmCSAnalyserDetail.ECQuantity)
        TDBGrid.Splits(0).DisplayColumns(CCOMMENT).AllowSizing = False
        'FetchStyle is set to True so
        'the FetchCellStyle event occurs to set the CELL style
        Dim i As Integer
        ' Covers all 11 columns, from index 0 to 10, so FetchCellStyle is raised for every cell.
        For i = CINDEX To CCOMMENT
            TDBGrid.Splits(0).DisplayColumns(i).FetchStyle = True
        Next
    End Sub

    'NextErr
    '
    'Set TDBGrid to the next error row.
    'If error row is filtered, MoveRelative does nothing.
    '
    Private Sub cmdNextErr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNextErr.Click
        Dim r As Short
        Dim l As Integer
        Dim start As Integer
        Dim loop_Renamed As Single
        Dim found As Boolean

        found = False
        ' The hidden CINDEX column holds the current row's position in X, so l is the row number
        ' the relative move starts from.
        l = Trim(TDBGrid.Columns(CINDEX).Text)
        ' First pass scans from the row after the current one to the end; example: current row 5
        ' and error rows 2 and 8 gives a move of 8 - 5 = +3.
        start = l + 1
        loop_Renamed = 0
        Do
            loop_Renamed = loop_Renamed + 1
            ' X.Value(r, CSTATE) is compared with the string "0" because the grid values come back
            ' as text.
            For r = start To nbOp - 1
                If X.Value(r, CSTATE) <> CStr(EState.EErrNone) Then
                    ' MoveRelative takes an offset from the current row, hence r - l rather than
                    ' r.
                    TDBGrid.MoveRelative(r - l)
                    found = True
                    Exit For
                End If
            Next
            ' Second pass wraps around and scans from row 0, which CINDEX also equals; with only
            ' error row 2 and current row 5 it moves -3. Two passes at most, so it ends when no
            ' row has an error.
            start = CINDEX
        Loop Until found Or loop_Renamed = 2
    End Sub

    'PreviousErr
    '
    'Set TDBGrid to the previous error row.
    'If error row is filtered, MoveRelative does nothing.
    '
    Private Sub cmdPreviousErr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPreviousErr.Click
        Dim r As Short
        Dim l As Integer
        Dim start As Integer
        Dim loop_Renamed As Single
        Dim found As Boolean

        found = False

        ' Same scheme as cmdNextErr_Click but scanning backward: first from the row above the
        ' current one down to row 0.
        l = Trim(TDBGrid.Columns(CINDEX).Text)
        start = l - 1
        loop_Renamed = 0
        Do
            loop_Renamed = loop_Renamed + 1
            ' Step -1 walks toward row 0; when start is below 0 the loop body is skipped.
            For r = start To CINDEX Step -1
                If X.Value(r, CSTATE) <> CStr(EState.EErrNone) Then
                    TDBGrid.MoveRelative(r - l)
                    found = True
                    Exit For
                End If
            Next
            ' The wrap-around pass starts again from the last row, nbOp - 1.
            start = nbOp - 1
        Loop Until found Or loop_Renamed = 2
    End Sub


    '
    'Activate
    '
    'Execute the first time the form is activated.
    'The CS analysis is done in the activate event instead of the load event
    'in order to allow the window to appear when there is a CS to analyze
    'and calculate the first problems.
    '
    Private Sub frmCSAnalyserDetail_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' Activated fires whenever the form regains focus; the GridLoaded flag keeps the analysis
        ' to the first activation and to explicit Retry clicks.
        If Not GridLoaded Then
            ' Paints the form before LoadGrid runs, as LoadGrid can take a while and shows a wait
            ' cursor.
            Me.Refresh() 'update the window before the analysis starts
            LoadGrid()
        End If
    End Sub

    'LoadForm
    '
    Private Sub frmCSAnalyserDetail_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        ' Cleared so that the first Activated event starts the analysis.
        GridLoaded = False

        'Save the icon set at the designing step
        hIconError = StatusBar.Panels.Item(0).Icon
        ' The design-time icon is kept in hIconError and removed until errors are found;
        ' RefreshStatus puts it back.
        StatusBar.Panels.Item(0).Icon = Nothing

        ' Captions come from the message tables, so LoadMessage must run before InitGrid sets the
        ' column captions from the same source.
        LoadMessage()
        InitGrid()
    End Sub

    '
    'UnloadForm
    '
    '
    Private Sub frmCSAnalyserDetail_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        ' Clearing CSIRef means a later reuse of this instance reads from the file source unless
        ' the caller sets it again.
        CompanyCode = Nothing
        CSIRef = Nothing
    End Sub


    '
    'LoadMessage()
    '
    'Load the form messages
    '
    Private Sub LoadMessage()
        '
        'Set the form caption
        '
        Me.Text = MMessage.FindMessage(6, EfrmCSAnalyserDetail.ETitle)
        '
        'Command Buttons
        '
        cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EClose)
        ' The arrow marks are added around the translated text to show the search direction.
        cmdNextErr.Text = MMessage.FindMessage(6, EfrmCSAnalyserDetail.EcmdNextErr) & " >"
        cmdPreviousErr.Text = "< " & MMessage.FindMessage(6, EfrmCSAnalyserDetail.EcmdPreviousErr)
        cmdRefresh.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ERetry)
        chkCheckInventory.Text = MMessage.FindMessage(6, EfrmCSAnalyserDetail.EchkCheckInventory)

        '
        'Init Transaction message
        '
        MTransaction = MMessage.FindMessage(6, EfrmCSAnalyserDetail.ETransaction)
    End Sub

    '
    'CloseForm
    '
    '
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    'LoadGrid
    '
    'Analyze both ways.
    'If errors are found, the status bar shows their count.
    Private Sub LoadGrid()
        ' Both passes run synchronously on the UI thread, so the wait cursor stays until the
        ' status bar is updated at the end.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' AnalyseDesc rebuilds X and resets nbOp and nbErr, so Retry starts from an empty grid.
        AnalyseDesc()
        ' Close errors are ignored so the second pass still runs; the recordset must be released
        ' because AnalyseAsc opens a new query into the same variable.
        On Error Resume Next
        GetResult.Close()
        On Error GoTo 0
        ' Relies on the rows and nbOp left by AnalyseDesc, so the two calls cannot be swapped.
        AnalyseAsc()

        TDBGrid.Refresh()
        '
        'Destroy the current resultset
        '
        On Error Resume Next
        ' The ascending result set is not needed after the analysis; failures to close it are
        ' ignored.
        GetResult.Close()
        On Error GoTo 0

        'Update Grid context
        UpdateContext()
        ' Set only after both passes, so Activated does not start a second analysis.
        GridLoaded = True

        'Update Status Bar
        If nbErr > 0 Then
            ' The text shows the count, e.g. three AddError calls give "<message> (3)", with the
            ' saved error icon.
            RefreshStatus(MMessage.FindMessage(6, EfrmCSAnalyserDetail.EErrFound) & " (" & CStr(nbErr) & ")", hIconError)
        Else
            RefreshStatus("", Nothing)
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    'RefreshStatus()
    '
    'Update the StatusBar text and icon
    '
    Private Sub RefreshStatus(ByVal text As String, ByVal icon As System.Drawing.Icon)
        Dim Panel As System.Windows.Forms.StatusBarPanel
        ' Panel 0 is both the text and the icon holder; the PANEL constants are not used here.
        Panel = StatusBar.Panels.Item(0)
        Panel.Text = text
        Panel.Icon = icon
    End Sub

    'InsertTransaction()
    '
    'Insert a Transaction object in the grid.
    '
    Private Sub InsertTransaction(ByVal Index As Integer, ByRef IRef As Double)
        ' Grows the row count first so the Redim below makes room for one extra row.
        nbOp += 1
        ' Keeps rows 0 to nbOp - 1 and columns 0 to 10; Index is expected to fall inside that
        ' range.
        X.Redim(0, nbOp - 1, 0, 10)
        X.Value(Index, CINDEX) = Index
        X.Value(Index, COPTYPE) = EOperation.ESOTransaction
        ' Format "000" pads the reference to three digits, e.g. 7 becomes "007".
        X.Value(Index, CIREF) = VB6.Format(IRef, "000")

        'Blank Transaction columns
        X.Value(Index, CTICKETCODE) = ""
        X.Value(Index, CAMOUNT) = ""
        X.Value(Index, CDISPLAYTYPE) = ""
        ' The inserted header starts with no error, so AddError writes its comment fresh.
        X.Value(Index, CSTATE) = EState.EErrNone
    End Sub

    'FillTransaction()
    '
    'Fill Transaction columns with a transaction code and a contract customer code
    '
    Private Sub FillTransaction(ByRef Index As Integer, ByRef TransactionCode As Integer, ByRef ContractCustomerCode As String)
        ' Gives "<transaction message> 12" and, when a contract customer code is present, 22
        ' spaces and that code in brackets, e.g. "(C1)".
        X.Value(Index, CTRANSACTION) = MTransaction & " " & CStr(TransactionCode) & _
         IIf(ContractCustomerCode <> "", Space(22) & "(" & ContractCustomerCode & ")", "")
    End Sub

    'AnalyseDesc()
    '
    'Analyse the control sheet from the last operation to the first one.
    '
    Private Sub AnalyseDesc()
        ' Reads newest first, so each transaction header row comes after the operations it starts;
        ' payments and sales are summed until that header is reached.
        Dim Result As Boolean
        Dim SOperation As New GSale.GSOperation
        Dim i As Integer
        '
        'Variables used to compare transaction value
        '
        Dim STransactionCode As Integer
        Dim SContractCustomerCode As String


        Dim BalanceAmount As Double
        Dim BalanceDifference As Double
        Dim SInternalRef As Object

        '
        'Reset counters
        SContractCustomerCode = ""
        ' nbOp is rebuilt from zero here; each later read or inserted header adds to it.
        nbOp = 0
        nbErr = 0
        BalanceAmount = 0
        BalanceDifference = 0

        ' A fresh array is bound to the grid, so rows from a previous run are dropped.
        X = New GUI.GXArray
        ' With nbOp at 0 the row range is 0 to -1, i.e. an empty grid with all columns.
        X.Redim(0, nbOp - 1, 0, 10)
        X.BindToGrid(TDBGrid)

        Dim l_bool As Boolean
        l_bool = False
        ' False asks for descending order by internal reference.
        Result = FindFirstSOperation(SOperation, l_bool)
        Do While Result
            ' Extends the array to the current nbOp, which the read that produced SOperation has
            ' already raised.
            X.Redim(0, nbOp - 1, 0, 10)
            ' The database source has no transaction rows of its own, so a header row is inserted
            ' each time the transaction code changes; since STransactionCode starts at 0, the
            ' first operation also gets one unless its code is 0.
            If (Not CSFromFile()) And SOperation.TransactionCode <> STransactionCode Then
                ' The inserted header shows the current operation's internal reference plus one,
                ' and sits at row i above the current operation.
                InsertTransaction(i, SOperation.InternalRef + 1)
                ' Labels the header with the current transaction code plus one and the contract
                ' customer code carried from the operations read before it.
                FillTransaction(i, SOperation.TransactionCode + 1, SContractCustomerCode)
                STransactionCode = SOperation.TransactionCode
                i += 1
            End If
            '
            'Write the column values that do not depend on operation type
            '
            X.Value(i, CINDEX) = i
            X.Value(i, COPTYPE) = SOperation.OperationType
            X.Value(i, CIREF) = VB6.Format(SOperation.InternalRef, "000")
            ' The shown amount is Amount plus Difference, formatted in the main currency without
            ' its code.
            X.Value(i, CAMOUNT) = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithoutCodeAlpha(SOperation.Amount.Value + SOperation.Difference.Value)
            X.Value(i, CDISPLAYTYPE) = GetDisplayType(SOperation.OperationType)
            X.Value(i, CSTATE) = EState.EErrNone

            'Last Transaction not found (Empty file)
            If i = 0 And CSFromFile() Then
                ' Only the first row read from a file is checked: the newest record must be a
                ' transaction row.
                If SOperation.OperationType <> EOperation.ESOTransaction Then
                    AddError(EState.EErrLastTransaction, i)
                End If
            End If
            ' A transaction row closes the group of operations read since the previous one, so its
            ' balance is checked here.
            If SOperation.OperationType = EOperation.ESOTransaction Then
                'Transaction Begin found. The transaction is renumbered
                FillTransaction(i, SOperation.TransactionCode, SOperation.ContractCustomerCode.Value)
                'Check if Balance is OK
                If Not GBasicGBGlobal_definst.GB.IsDoubleEQ(BalanceAmount, BalanceDifference) Then
                    ' Payments summed into BalanceAmount must equal sales summed into
                    ' BalanceDifference; e.g. sales of 10 and 5 with one payment of 15 pass, while
                    ' a payment of 14 marks this row.
                    AddError(EState.EErrBalance, i)
                End If
                ' Reset so that the next transaction's operations are summed from zero.
                BalanceAmount = 0
                BalanceDifference = 0
            Else
                '
                'Write the column values that depend on operation type
                '
                X.Value(i, CTRANSACTION) = SOperation.TicketLabel.Value
                SContractCustomerCode = SOperation.ContractCustomerCode.Value
                ' Payment rows show their payment type in the ticket column and leave the price
                ' group blank.
                If GSaleGSLGlobal_definst.GSL.IsPaymentOperation(SOperation.OperationType) Then
                    X.Value(i, CTICKETCODE) = SOperation.PaymentTypeCode.Value
                    X.Value(i, CPRICEGROUP) = ""
                Else
                    ' Ticket code and usage are joined with no separator, e.g. code "AB" with
                    ' usage 3 shows "AB3".
                    X.Value(i, CTICKETCODE) = SOperation.TicketCode.Value & CStr(SOperation.Usage)
                    X.Value(i, CPRICEGROUP) = SOperation.PriceGroupCode.Value
                End If
                '
                'Check Mandatory values
                '
                If SOperation.MainCurrencyCode.Value = "" Then
                    ' Each check calls AddError on its own, so one row can collect several
                    ' messages.
                    AddError(EState.EErrMainCurrencyCodeMissing, i)
                End If
                If SOperation.CurrencyCode.Value = "" Then
                    AddError(EState.EErrCurrencyCodeMissing, i)
                End If
                ' These five checks flag a code given without its partner code, with the known
                ' values in the detail text.
                If SOperation.OrderCode.Value <> "" And SOperation.ClientCode.Value = "" Then AddError(EState.EErrClientMissing, i, "(OrderCode=" & SOperation.OrderCode.Value & ", ClientCode=?)")
                If SOperation.ClientCompanyCode.Value <> "" And SOperation.ClientCode.Value = "" Then AddError(EState.EErrClientMissing, i, "(ClientCompanyCode=" & SOperation.ClientCompanyCode.Value & ", ClientCode=?)")
                If SOperation.OrderCompanyCode.Value <> "" And SOperation.OrderCode.Value = "" Then AddError(EState.ErrOrderCodeMissing, i, "(OrderCompanyCode=" & SOperation.OrderCompanyCode.Value & ", OrderCode=?)")
                If SOperation.OrderCode.Value <> "" And SOperation.OrderCompanyCode.Value = "" Then AddError(EState.ErrCompanyCodeMissing, i, "(OrderCode=" & SOperation.OrderCode.Value & ", OrderCompanyCode=?)")
                If SOperation.ClientCode.Value <> "" And SOperation.ClientCompanyCode.Value = "" Then AddError(EState.ErrCompanyCodeMissing, i, "(ClientCode=" & SOperation.ClientCode.Value & ", ClientCompanyCode=?)")

                '
                'Check tables
                '
                If chkCheckInventory.Checked = True Then
                    ' The lookups run only when the inventory check box is ticked, as each call
                    ' looks up a reference table.
                    If GData.GDataProxy.GetCurrency(SOperation.CompanyCode, SOperation.MainCurrencyCode) Is Nothing Then
                        AddError(EState.ErrCurrencyNotFoundInInventory, i, "(MainCurrencyCode=" & SOperation.MainCurrencyCode.ToString & ")")
                    End If
                    If GData.GDataProxy.GetCurrency(SOperation.CompanyCode, SOperation.CurrencyCode) Is Nothing Then
                        AddError(EState.ErrCurrencyNotFoundInInventory, i, "(CurrencyCode=" & SOperation.CurrencyCode.ToString & ")")
                    End If
                    ' Empty contract customer codes are skipped, so only a code that is given but
                    ' unknown is flagged.
                    If Not String.IsNullOrEmpty(SOperation.ContractCustomerCode.Value) AndAlso GData.GDataProxy.GetContractCustomer(SOperation.CompanyCode, SOperation.ContractCustomerCode) Is Nothing Then
                        AddError(EState.ErrContractCustomerNotFoundInInventory, i, "(ContractCustomerCode=" & SOperation.ContractCustomerCode.Value & ")")
                    End If
                End If

                ' Only payment amounts add to BalanceAmount; sales go to BalanceDifference below,
                ' and other operation types add to neither.
                If GSaleGSLGlobal_definst.GSL.IsPaymentOperation(SOperation.OperationType) Then
                    '
                    'Update counters
                    '
                    BalanceAmount += SOperation.Amount.Value + SOperation.Difference.Value
                    '
                    'Check Mandatory values
                    '
                    If SOperation.PaymentTypeCode.Value = "" Then
                        AddError(EState.EErrPaymentTypeMissing, i)
                    End If
                    ' A term payment needs a contract customer code; without one this row is
                    ' marked.
                    If SOperation.PaymentTypeCode.Value = GDataGDGlobal_definst.GD.GDConfig.TermPayment_Code.Value And SOperation.ContractCustomerCode.Value = "" Then
                        'This PC is not exported to ERP
                        AddError(EState.ErrTermPaymentWithoutCC, i)
                    End If
                    '
                    'Check Tables
                    '
                    If chkCheckInventory.Checked = True Then
                        If GData.GDataProxy.GetPaymentType(SOperation.CompanyCode, SOperation.PaymentTypeCode) Is Nothing Then
                            AddError(EState.ErrPaymentTypeNotFoundInInventory, i)
                        End If
                    End If
                    '
                    'Check Specific values
                    '
                ElseIf GSaleGSLGlobal_definst.GSL.IsSaleOperation(SOperation.OperationType) Then
                    '
                    'Update counters
                    '
                    BalanceDifference += SOperation.Amount.Value + SOperation.Difference.Value
                    '
                    'Check Mandatory values
                    '
                    If SOperation.TicketCode.Value = "" Then
                        AddError(EState.EErrTicketCodeMissing, i)
                    End If
                    If SOperation.TicketCompanyCode.Value = "" Then
                        AddError(EState.ErrCompanyCodeMissing, i, "(TicketCompanyCode)")
                    End If
                    If SOperation.PriceGroupCode.Value = "" Then
                        AddError(EState.EErrPriceGroupeCodeMissing, i)
                    End If
                    ' Marked when the usage is below the ticket minimum, e.g. usage 1 and minimum
                    ' 2 gives " (1<2)".
                    If SOperation.TicketMinUnit > SOperation.Usage Then
                        AddError(EState.EErrInvalidMinUnitUsage, i, " (" & CStr(SOperation.Usage) & "<" & CStr(SOperation.TicketMinUnit) & ")")
                    End If
                    ' A minimum unit below 1 is reported on its own with its value, e.g. " (=0)".
                    If SOperation.TicketMinUnit < 1 Then
                        AddError(EState.EErrInvalidMinUnitValue, i, " (=" & CStr(SOperation.TicketMinUnit) & ")")
                    End If
                    '
                    'Check Tables
                    '
                    If chkCheckInventory.Checked = True Then
                        If GData.GDataProxy.GetTicket(SOperation.TicketCompanyCode, SOperation.TicketCode, SOperation.Usage) Is Nothing Then
                            AddError(EState.ErrTicketNotFoundInInventory, i)
                        End If
                        If GData.GDataProxy.GetPriceGroup(SOperation.TicketCompanyCode, SOperation.PriceGroupCode) Is Nothing Then
                            AddError(EState.ErrPriceGroupNotFoundInInventory, i)
                        End If
                    End If

                    ' Price times quantity must equal the stored amount, e.g. 12.5 * 2 = 25;
                    ' otherwise the three values are shown.
                    If Not GBasicGBGlobal_definst.GB.IsDoubleEQ(SOperation.TicketPrice.Value * SOperation.Quantity, SOperation.Amount.Value) Then
                        AddError(EState.ErrInvalidAmounts, i, String.Format("({0}*{1}<>{2})", SOperation.TicketPrice.Value.ToString(), SOperation.Quantity, SOperation.Amount.Value))
                    End If

                End If
                ' End of PaymentType or TicketCode analysis
                If GSaleGSLGlobal_definst.GSL.IsLinkOperation(SOperation.OperationType) Then
                    ' Runs for link operations whatever their payment or sale kind, so a zero or
                    ' negative link quantity is always flagged.
                    If SOperation.LinkQuantity <= 0 Then
                        AddError(EState.ErrInvalidLinkQuantity, i, " (=" & CStr(SOperation.LinkQuantity) & ")")
                    End If
                End If 'if link operation
            End If 'IF TRANSACTION BEGIN
            ' Zero quantities are left blank, so payment rows show no quantity.
            If SOperation.Quantity <> 0 Then
                X.Value(i, CQUANTITY) = SOperation.Quantity
            End If
            ' i moves to the next row after the read; for the database source the read also raises
            ' nbOp.
            Result = FindNextSOperation(GetResult(), SOperation)
            i += 1
        Loop
        'End of Tester is not found
        If (Not CSFromFile()) Then
            ' The oldest transaction of the database source has no code change after it, so a last
            ' header row is appended here, labelled transaction 1 with reference 1.
            InsertTransaction(nbOp, 1)
            ' InsertTransaction has raised nbOp, so the new header is at nbOp - 1; it takes the
            ' contract customer code of the last operation read.
            FillTransaction(nbOp - 1, 1, SOperation.ContractCustomerCode.Value)
        End If

    End Sub

    'AnalyseAsc()
    '
    'Check the linked operations coherence from first index to nbOp.
    'Contract customer and transaction codes are checked
    Private Sub AnalyseAsc()

        Dim Result As Boolean
        Dim SOperation As New GSale.GSOperation
        Dim i As Integer
        Dim SContractCustomerCode As New GBasic.GBString
        Dim STransactionCode As Integer
        Dim SInternalRef As String
        Dim nbRows As Integer

        'Reset values
        SInternalRef = ""
        ' The query functions overwrite nbOp, so the row count from AnalyseDesc is saved first.
        i = nbOp
        Dim l_bool As Boolean
        l_bool = True
        ' True asks for ascending order, the reverse of the grid's order.
        Result = FindFirstSOperation(SOperation, l_bool)
        ' Restores the row count; nbRows keeps it again because FindNextSOperation raises nbOp for
        ' the database source.
        nbOp = i
        nbRows = nbOp
        ' Starts at the last grid row, which holds the oldest operation, and moves up as newer
        ' operations are read.
        i = nbOp - 1
        Do While Result
            ' Skips inserted header rows so each operation lines up with its own row; for the
            ' database source the first pass skips the header appended at the end of AnalyseDesc.
            If (Not CSFromFile()) And (X.Value(i, COPTYPE) = EOperation.ESOTransaction) Then
                i -= 1
            End If
            '
            'First transaction not found (Empty file)
            If i = nbOp - 1 And CSFromFile() Then
                ' Only the first record read from a file is checked: the oldest record must be a
                ' transaction row.
                If SOperation.OperationType <> EOperation.ESOTransaction Then
                    AddError(EState.EErrFirstTransaction, i)
                End If
            End If

            ' A transaction row sets the contract customer and transaction code that the
            ' operations after it must carry.
            If SOperation.OperationType = EOperation.ESOTransaction Then
                '
                'New transaction found
                '
                SContractCustomerCode.Value = SOperation.ContractCustomerCode.Value
                STransactionCode = SOperation.TransactionCode
            Else
                '
                'Operation found
                '
                'Check the transaction is the same as the previous operation
                If CSFromFile() And SOperation.ContractCustomerCode.Value <> SContractCustomerCode.Value Then
                  ' File source only: each operation must carry the contract customer code of the
                  ' transaction row before it; the detail shows found and required values.
                  AddError(EState.EErrCCCode, i, GetRequired(SOperation.ContractCustomerCode.VBtoSQL, SContractCustomerCode.VBtoSQL))
                End If
                ' File source only: the transaction code must match that of the last transaction
                ' row read.
                If CSFromFile() And SOperation.TransactionCode <> STransactionCode Then
                  AddError(EState.EErrTransactionCode, i, GetRequired(SOperation.TransactionCode, STransactionCode))
                End If

                ' A main operation stores its internal reference so the link operations after it
                ' can be compared with it.
                If GSaleGSLGlobal_definst.GSL.IsMainOperation(SOperation.OperationType) Then
                    SInternalRef = SOperation.InternalRef
                ElseIf GSaleGSLGlobal_definst.GSL.IsLinkOperation(SOperation.OperationType) Then
                    'Check the Main link operation internal reference is the same than the previous 
                    If SOperation.MainInternalRef <> SInternalRef Then
                        ' The link's MainInternalRef must equal the reference of the last main
                        ' operation read.
                        AddError(EState.EErrMainLinkTicket, i)
                    End If
                End If
            End If
            ' Moves up one grid row, toward newer operations.
            i -= 1
            Result = FindNextSOperation(GetResult(), SOperation)
        Loop
        ' Leaves nbOp at the row count from AnalyseDesc, whatever the reads added.
        nbOp = nbRows
    End Sub

    '
    'AddError
    '
    'Mark the status as an error
    'Set the state and error message in the right most column
    '
    Private Sub AddError(ByVal State As EState, ByRef i As Integer, Optional ByRef Comment As String = "")

        ' The state number picks the text in message table 5 and the optional detail is appended.
        Dim sComment As String = MMessage.FindMessage(5, CShort(State)) & Comment

        ' The first error replaces the comment; later ones are appended after "; ", e.g. "A; B".
        If X.Value(i, CSTATE) = CStr(EState.EErrNone) Then
            X.Value(i, CCOMMENT) = sComment
        Else
            X.Value(i, CCOMMENT) &= "; " & sComment
        End If
        ' The state keeps only the latest error, but any non-zero value marks the row for
        ' navigation and styling.
        X.Value(i, CSTATE) = State
        ' Counted per call, not per row.
        nbErr += 1
    End Sub

    '
    'GetDisplayType()
    '
    'Convert the Operation type into a displayable type
    Private Function GetDisplayType(ByRef OpType As EOperation) As String
        ' Types not listed, including payments and transaction rows, get an empty display type.
        Select Case OpType
            Case EOperation.ESODeposit
                GetDisplayType = "V"
            Case EOperation.ESOUseSale, EOperation.ESORejectSale
                GetDisplayType = "R"
            Case EOperation.ESOSubscriptionSale
                GetDisplayType = "C"
            Case EOperation.ESORentalSale
                GetDisplayType = "AC"
            Case EOperation.ESOPackageExchangeSale
                GetDisplayType = "AV"
            Case Else
                GetDisplayType = ""
        End Select
    End Function

    '
    'InitSOperation
    '
    'Load SOperation from a resultset
    '
    Private Sub InitSOperation(ByRef MyResult As Object, ByRef SOperation As GSale.GSOperation)
        ' Fields are read by column name, so both queries must return every name used here, with
        ' aliases such as IRef, Usage and Quantity.
        SOperation.CompanyCode.SQLToVB(MyResult("CompanyCode").value)
        SOperation.InternalRef = MyResult("IRef").value
        SOperation.TransactionCode = MyResult("TransactionCode").value
        SOperation.OperationType = MyResult("OperationType").value
        SOperation.ContractCustomerCode.SQLToVB(MyResult("ContractCustomerCode").value)
        SOperation.ClientCompanyCode.SQLToVB(MyResult("ClientCompanyCode").Value)
        SOperation.ClientCode.SQLToVB(MyResult("ClientCode").Value)
        SOperation.OrderCompanyCode.SQLToVB(MyResult("OrderCompanyCode").Value)
        SOperation.OrderCode.SQLToVB(MyResult("OrderCode").Value)
        SOperation.PriceGroupCode.SQLToVB(MyResult("PriceGroupCode").value)
        SOperation.TicketCompanyCode.SQLToVB(MyResult("TicketCompanyCode").value)
        SOperation.TicketCode.SQLToVB(MyResult("TicketCode").value)
        SOperation.TicketLabel.SQLToVB(MyResult("TicketLabel").value)
        SOperation.TicketMinUnit = MyResult("TicketMinUnit").value
        SOperation.TicketPrice.SQLToVB(MyResult("TicketPrice").value)
        SOperation.Quantity = MyResult("Quantity").value
        SOperation.Amount.Value = MyResult("Amount").value
        SOperation.Difference.Value = MyResult("Difference").value
        SOperation.Usage = MyResult("Usage").value
        SOperation.LinkQuantity = MyResult("LinkQuantity").value
        ' A null main reference is stored as 0.
        If Not IsDBNull(MyResult("MainInternalRef").value) Then
            SOperation.MainInternalRef = MyResult("MainInternalRef").value
        Else
            SOperation.MainInternalRef = 0.0
        End If
        SOperation.PaymentTypeCode.SQLToVB(MyResult("PaymentTypeCode").value)
        SOperation.CurrencyCode.SQLToVB(MyResult("CurrencyCode").value)
        SOperation.MainCurrencyCode.SQLToVB(MyResult("MainCurrencyCode").value)
    End Sub

    '
    'FindFirstSOperationDAO
    '
    'Load SOperation from a DAO resultset
    '
    Function FindFirstSOperationDAO(ByRef SOperation As GSale.GSOperation, ByRef Asc_Renamed As Boolean) As Boolean
        ' Reads the operations of CompanyCode from the file's SOperation table.
        Dim result As Boolean
        Dim SqlString As String

        result = True

        ' The select list has repeated columns and more than InitSOperation reads; only the names
        ' used there matter.
        SqlString = "SELECT InternalRef as IRef,CompanyCode, TransactionCode,SCashState_InternalRef,CashDeskCode,CashDeskModelCode,"
        SqlString = SqlString & "UserCode,OperationType,OperationDate,CompanyCode,TicketCompanyCode,ContractCustomerCode,"
        SqlString = SqlString & "Voucher,PriceGroupCode,NumberOfPrinted,TicketCompanyCode,TicketCode,TicketLabel,TicketMinUnit,Usage,"
        SqlString = SqlString & "Quantity,LinkQuantity,NumFirstTicket,NumControlTicket,Label,StartValidityDate,"
        SqlString = SqlString & "EndValidityDate,MainInternalRef,PaymentInternalRef,PaymentTypeCode,CurrencyCode,"
        SqlString = SqlString & "MainCurrencyCode,CurrencyTicketPrice,TicketPrice,Amount,CurrencyAmount,Difference,"
        SqlString = SqlString & "NumberOfDuplicate,TaxRate,DiscountRate,AmountLabel,Deposit,RealNumberOfPrinted,"
        SqlString = SqlString & "RealNumberOfDuplicate,ClientCompanyCode,ClientCode,OrderCompanyCode,OrderCode,LinkQuantity"
        SqlString = SqlString & " FROM SOperation"
        SqlString = SqlString & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        ' Asc_Renamed picks the order by internal reference; both passes depend on it being
        ' opposite.
        SqlString = SqlString & " ORDER BY InternalRef " & IIf(Asc_Renamed, "ASC", "DESC")

        ' nbOp is passed to the query helper and then tested as the number of rows returned.
        result = GSaleGSLGlobal_definst.GSL.ExecuteQueryWithResult(SqlString, resultDAO, nbOp)
        If result = True Then
            ' An empty result returns False, so the analysis loops do not run.
            If nbOp <> 0 Then
                InitSOperation(resultDAO, SOperation)
            Else
                result = False
            End If
        Else
            GUI.GErrorMessage.Display(GSaleGSLGlobal_definst.GSL.Error, True, "", "", Nothing)
        End If
        FindFirstSOperationDAO = result
    End Function


    '
    'FindLastSOperation
    '
    'Find the last operation available and return it in SOperation, return True if success
    '
    Function FindLastSOperation(ByRef result As Object, ByRef SOperation As GSale.GSOperation) As Boolean
        ' Moves to the last record and loads it when the result set exists; nothing in this class
        ' calls it.
        Dim flag As Boolean
        flag = Not result Is Nothing
        If flag Then
            result.MoveLast()
            InitSOperation(result, SOperation)
        End If
        FindLastSOperation = flag
    End Function

    '
    'FindFirstSOperationRDO
    '
    'Load SOperation from a resultset
    '
    Private Function FindFirstSOperationRDO(ByRef SOperation As GSale.GSOperation, ByRef Asc_Renamed As Boolean) As Boolean
        ' Reads the operations of cash state CSIRef from the sale, order and payment tables.
        Dim result As Boolean
        Dim SqlString As String
        ' The database source counts rows as they are read: 1 here on success, then one per
        ' FindNextSOperation.
        nbOp = 0

        ' The three selects must keep the same column order, since a UNION matches columns by
        ' position and takes its column names from the first select.
        SqlString = "("
        SqlString = SqlString & "SELECT CS.InternalRef,"
        SqlString = SqlString & "SO.InternalRef as IRef,"
        SqlString = SqlString & "SO.MSaleOperation_InternalRef as MainInternalRef,"
        SqlString = SqlString & "SO.TransactionCode,"
        SqlString = SqlString & "SO.CompanyCode,"
        SqlString = SqlString & "SO.OperationType,"
        SqlString = SqlString & "SO.OperationDate,"
        SqlString = SqlString & "SO.TicketCompanyCode,"
        SqlString = SqlString & "SO.TicketCode,"
        SqlString = SqlString & "SO.TicketMinUnit,"
        SqlString = SqlString & "SO.TicketUsage as Usage,"
        SqlString = SqlString & "NULL as TicketLabel,"
        SqlString = SqlString & "NULL as PaymentTypeCode,"
        SqlString = SqlString & "SO.PriceGroupCode,"
        SqlString = SqlString & "SO.MainCurrencyCode,"
        SqlString = SqlString & "SO.Ticketprice,"
        SqlString = SqlString & "SO.Amount,"
        SqlString = SqlString & "SO.TicketQuantity as Quantity,"
        SqlString = SqlString & "SO.Difference,"
        SqlString = SqlString & "SO.CurrencyCode,"
        SqlString = SqlString & "SO.CurrencyAmount,"
        SqlString = SqlString & "SO.ContractCustomerCompanyCode,"
        SqlString = SqlString & "SO.ContractCustomerCode,"
        SqlString = SqlString & "SO.Voucher,"
        SqlString = SqlString & "SO.OrderCompanyCode,"
        SqlString = SqlString & "SO.OrderCode,"
        ' Every branch returns 1, so the link quantity check in AnalyseDesc does not flag rows
        ' from this source.
        SqlString = SqlString & "1 as LinkQuantity," 'Not yet available
        SqlString = SqlString & "SO.ClientCompanyCode,"
        SqlString = SqlString & "SO.ClientCode"
        SqlString = SqlString & " FROM CashState as CS, SaleOperation as SO"
        SqlString = SqlString & " WHERE CS.InternalRef" & CSIRef.VBtoSQLEgal
        SqlString = SqlString & " AND CS.InternalRef = SO.CashState_InternalRef"
        SqlString = SqlString & " AND CS.CompanyCode = SO.CompanyCode"
        SqlString = SqlString & ")"
        ' A plain UNION also removes rows that are identical in every column.
        SqlString = SqlString & "UNION"
        SqlString = SqlString & "("
        SqlString = SqlString & "SELECT CS.InternalRef,"
        SqlString = SqlString & "OO.InternalRef,"
        SqlString = SqlString & "OO.MOrderOperation_InternalRef as MainInternalRef,"
        SqlString = SqlString & "OO.TransactionCode,"
        SqlString = SqlString & "OO.CompanyCode,"
        SqlString = SqlString & "OO.OperationType,"
        SqlString = SqlString & "OO.OperationDate,"
        SqlString = SqlString & "OO.TicketCompanyCode,"
        SqlString = SqlString & "OO.TicketCode,"
        SqlString = SqlString & "OO.TicketMinUnit,"
        SqlString = SqlString & "OO.TicketUsage as Usage,"
        SqlString = SqlString & "NULL as TicketLabel,"
        SqlString = SqlString & "NULL as PaymentTypeCode,"
        SqlString = SqlString & "OO.PriceGroupCode,"
        SqlString = SqlString & "OO.MainCurrencyCode,"
        SqlString = SqlString & "OO.Ticketprice,"
        SqlString = SqlString & "OO.Amount,"
        SqlString = SqlString & "OO.TicketQuantity as Quantity,"
        SqlString = SqlString & "OO.Difference,"
        SqlString = SqlString & "OO.CurrencyCode,"
        SqlString = SqlString & "OO.CurrencyAmount,"
        SqlString = SqlString & "OO.ContractCustomerCompanyCode,"
        SqlString = SqlString & "OO.ContractCustomerCode,"
        SqlString = SqlString & "OO.Voucher,"
        SqlString = SqlString & "OO.OrderCompanyCode,"
        SqlString = SqlString & "OO.OrderCode,"
        SqlString = SqlString & "1 as LinkQuantity," 'Not yet available
        SqlString = SqlString & "OO.ClientCompanyCode,"
        SqlString = SqlString & "OO.ClientCode"
        SqlString = SqlString & " FROM CashState as CS, OrderOperation as OO"
        SqlString = SqlString & " WHERE CS.InternalRef" & CSIRef.VBtoSQLEgal
        SqlString = SqlString & " AND CS.InternalRef = OO.CashState_InternalRef"
        SqlString = SqlString & " AND CS.CompanyCode = OO.CompanyCode"
        SqlString = SqlString & ")"
        SqlString = SqlString & "UNION"
        SqlString = SqlString & "("
        SqlString = SqlString & "SELECT CS.InternalRef,"
        SqlString = SqlString & "PO.InternalRef,"
        ' Payment rows have no main operation, so their main reference is 0.
        SqlString = SqlString & "0 as MainInternalRef,"
        SqlString = SqlString & "PO.TransactionCode,"
        SqlString = SqlString & "PO.CompanyCode,"
        SqlString = SqlString & "PO.OperationType,"
        SqlString = SqlString & "PO.OperationDate,"
        ' Ticket fields are null or 0 for payments so the column list lines up with the sale and
        ' order selects.
        SqlString = SqlString & "NULL as TicketCompanyCode,"
        SqlString = SqlString & "NULL as TicketCode,"
        SqlString = SqlString & "0 as TicketMinUnit,"
        SqlString = SqlString & "0 as Usage,"
        SqlString = SqlString & "NULL as TicketLabel,"
        SqlString = SqlString & "PO.PaymentTypeCode,"
        SqlString = SqlString & "NULL as PriceGroupCode,"
        SqlString = SqlString & "PO.MainCurrencyCode,"
        SqlString = SqlString & "0,"
        SqlString = SqlString & "PO.Amount,"
        SqlString = SqlString & "0 as Quantity,"
        SqlString = SqlString & "PO.Difference,"
        SqlString = SqlString & "PO.CurrencyCode,"
        SqlString = SqlString & "PO.CurrencyAmount,"
        SqlString = SqlString & "PO.ContractCustomerCompanyCode,"
        SqlString = SqlString & "PO.ContractCustomerCode,"
        SqlString = SqlString & "PO.Voucher,"
        SqlString = SqlString & "NULL as OrderCompanyCode,"
        SqlString = SqlString & "NULL as OrderCode,"
        SqlString = SqlString & "1 as LinkQuantity," 'Not yet available
        SqlString = SqlString & "PO.ClientCompanyCode,"
        SqlString = SqlString & "PO.ClientCode"
        SqlString = SqlString & " FROM CashState as CS, PaymentOperation as PO"
        SqlString = SqlString & " WHERE CS.InternalRef" & CSIRef.VBtoSQLEgal
        SqlString = SqlString & " AND CS.CompanyCode=PO.CompanyCode"
        SqlString = SqlString & " AND CS.InternalRef=PO.CashState_InternalRef"
        SqlString = SqlString & ")"
        ' IRef names the first select's column and applies to the whole union.
        SqlString = SqlString & " ORDER BY IRef " & IIf(Asc_Renamed, "ASC", "DESC")

        ' Runs through the GA object and stores the result in resultRDO.
        result = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(SqlString, resultRDO)

        If result = True Then
            ' An empty result counts as not found, so nbOp stays 0.
            result = Not resultRDO.EOF
            If result = True Then
                InitSOperation(resultRDO, SOperation)
                nbOp = nbOp + 1
            End If
        Else
            GUI.GErrorMessage.Display(GSaleGSLGlobal_definst.GSL.Error, True, "", "", Nothing)
        End If
        FindFirstSOperationRDO = result
    End Function
    ''' <summary>
    ''' Returns the recordset for the active source, so the shared loops can use either one.
    ''' </summary>
    Private Function GetResult() As Object
        If CSFromFile() = True Then
            GetResult = resultDAO
        Else
            GetResult = resultRDO
        End If
    End Function
    '
    'FindFirstSOperation()
    '
    'Search the transaction first operation
    'The search query depends on the source of the control sheet.
    '
    Private Function FindFirstSOperation(ByRef SOperation As GSale.GSOperation, ByRef Asc_Renamed As Boolean) As Boolean
        ' The source is chosen on every call, so CSIRef must not change between the two passes.
        If CSFromFile() Then
            FindFirstSOperation = FindFirstSOperationDAO(SOperation, Asc_Renamed)
        Else
            FindFirstSOperation = FindFirstSOperationRDO(SOperation, Asc_Renamed)
        End If
    End Function

    '
    'CSFromFile()
    '
    'Return True if the CS source is the file transferred from the PC
    '
    Private Function CSFromFile() As Boolean
        ' True when CSIRef is Nothing; the database source needs CSIRef to be set.
        CSFromFile = (Me.CSIRef Is Nothing)
    End Function

    '
    'FindNextSOperation()
    '
    'Return then next SOperation in result. Return True if success
    '
    Function FindNextSOperation(ByRef result As Object, ByRef SOperation As GSale.GSOperation) As Boolean
        ' Advances first, then loads, because the current record was already read by the previous
        ' call.
        Dim flag As Boolean
        flag = Not result Is Nothing
        If flag Then
            ' A result already at EOF returns False without moving.
            flag = Not result.EOF
        End If
        If flag Then
            result.MoveNext()
        End If
        If flag Then
            ' Checked again after the move, so passing the last record ends the loop.
            flag = Not result.EOF
        End If

        If flag Then
            InitSOperation(result, SOperation)
            ' Only the database source counts here, since for the file source nbOp already holds
            ' the row count.
            If (TypeOf result Is GBasic.GMDBResultSet) Then
                nbOp += 1
            End If
        End If
        FindNextSOperation = flag
    End Function

    'Fetch_style()
    '
    'Set the colors to apply for Cell(Row, Col)
    'The cell style is not propagated to the cell child and parent
    '
    Private Sub TDBGrid_FetchCellStyle(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles TDBGrid.FetchCellStyle
        ' Styles are set per cell at draw time from the values in X, as FetchStyle was enabled in
        ' InitGrid.
        Dim OpType As Object
        ' Rows with no operation type are left with the default style.
        If TypeOf X.Value(eventArgs.Row, COPTYPE) Is System.DBNull Then Exit Sub
        ' Transaction header rows get their own background on every column.
        If (X.Value(eventArgs.Row, COPTYPE) = EOperation.ESOTransaction) Then
            eventArgs.CellStyle.BackColor = System.Drawing.Color.FromArgb(17, 145, 177)
        End If
        ' The display type column is colored by operation type; other types keep the default.
        If eventArgs.Col = CDISPLAYTYPE Then
            'Used to optimize, because the FetchCellStyle event is fired often
            OpType = X.Value(eventArgs.Row, COPTYPE)
            Select Case OpType
                Case EOperation.ESODeposit
                    eventArgs.CellStyle.BackColor = System.Drawing.Color.FromArgb(183, 183, 255)
                Case EOperation.ESOMoneyExchange
                    eventArgs.CellStyle.BackColor = System.Drawing.Color.FromArgb(98, 98, 255)
                Case EOperation.ESOUseSale, EOperation.ESORejectSale
                    eventArgs.CellStyle.BackColor = System.Drawing.Color.FromArgb(255, 128, 239)
                Case EOperation.ESOPackageExchangeSale
                    eventArgs.CellStyle.BackColor = System.Drawing.Color.FromArgb(240, 242, 177)
                Case EOperation.ESOPaperTicket
                    eventArgs.CellStyle.BackColor = System.Drawing.Color.FromArgb(245, 238, 129)
                Case EOperation.ESOSubscriptionSale
                    eventArgs.CellStyle.BackColor = System.Drawing.Color.FromArgb(183, 255, 183)
                Case EOperation.ESOSaleForFree
                    eventArgs.CellStyle.BackColor = System.Drawing.Color.FromArgb(100, 200, 100)
                Case EOperation.ESOCheckOut
                    eventArgs.CellStyle.BackColor = System.Drawing.Color.FromArgb(132, 98, 147)
                Case EOperation.ESORentalSale
                    eventArgs.CellStyle.BackColor = System.Drawing.Color.FromArgb(167, 140, 179)
            End Select
        ElseIf X.Value(eventArgs.Row, COPTYPE) <> EOperation.ESOTransaction Then
            ' Other columns of operation rows get a light background; header rows keep theirs.
            eventArgs.CellStyle.BackColor = System.Drawing.Color.FromArgb(244, 243, 242)
        End If
        '
        'Color modification for error
        '
        If X.Value(eventArgs.Row, CSTATE) <> EState.EErrNone Then
            ' Error header rows get a darker background so the red text still shows.
            If X.Value(eventArgs.Row, COPTYPE) = EOperation.ESOTransaction Then
                eventArgs.CellStyle.BackColor = System.Drawing.Color.FromArgb(0, 90, 122)
            End If
            ' Any row with an error state gets red text on every column.
            eventArgs.CellStyle.ForeColor = System.Drawing.Color.Red
        End If
    End Sub


    'UpdateContext()
    '
    'Update the grid context (Enabled properties)
    '
    Private Sub UpdateContext()
        ' Both buttons need at least one row and one error; otherwise there is nothing to move to.
        cmdNextErr.Enabled = (nbOp > 0) And (nbErr > 0)
        cmdPreviousErr.Enabled = (nbOp > 0) And (nbErr > 0)
    End Sub

    '
    'GetRequired()
    '
    ' Returns " (=VALUE ; REQUIREDVALUE Obligatoire)"
    '
    Private Function GetRequired(ByRef Value As String, ByRef RequiredValue As String) As String
        ' Gives " (=<found> ; <required> <required message>)", with only the found value trimmed.
        GetRequired = " (=" & Trim(Value) & " ; " & RequiredValue & " " & MMessage.FindMessage(6, EfrmCSAnalyserDetail.ERequired) & ")"
    End Function

    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
        ' Runs both passes again, so a change of the inventory check box takes effect.
        LoadGrid()
    End Sub
End Class
