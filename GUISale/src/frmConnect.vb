' Runs the sign-in dialog of the sale workstation in one of two modes: opening a sale session, or
' creating a stopped cash state for a given date. The caller picks the mode through ShowConnect or
' ShowCreateCashState, and the form's Load and Activated handlers prepare the company and cash
' desk model combos from that mode. Pressing OK checks the cash desk model password and the user
' password, then builds the shared cash state, configuration and tape objects held in GGlobal and
' the GSL instance. mContinue records success, and the Closed handler turns it into the dialog
' result the caller gets back.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmConnect
	Inherits System.Windows.Forms.Form
	Private Const MyDomain As GDeclaration.EUISaleDomain = GDeclaration.EUISaleDomain.EUISDConnect

	''' <summary>
	''' Message numbers looked up with FindMessage in this form's message domain, used for the
	''' captions and error texts below.
	''' </summary>
	Private Enum ELabel
		ECompany = 0
		EfraCashdeskModel = 1
		EfraUser = 2
		ECashdeskModelPassword = 3
		EOK = 4
		ECancel = 5
		EUserPassword = 6
		EUserCode = 8
		ECashDeskModelCode = 9
		ENoSaleCashDesk = 10
		ENoSalePrivilege = 11
		ECreateEmptyCashState = 13
		ECheckAgainstPiracy = 14
		ECheckAgainstPiracyTitle = 15
	End Enum

	''' <summary>
	''' Set True only at the end of a fully successful OK path; Load resets it so that each showing
	''' starts as a cancel.
	''' </summary>
	Private mContinue As Boolean

	Private Enum EShowConnect
		EConnectSale = 0
		EConnectCreateCashState = 1
	End Enum
	''' <summary>
	''' Chosen by ShowConnect or ShowCreateCashState before ShowDialog, because the Load handler and
	''' the OK button both branch on it.
	''' </summary>
	Private m_mode As EShowConnect
	''' <summary>
	''' The date for the empty cash state, used only in create mode for the title and for
	''' CreateStoppedSCashState.
	''' </summary>
	Private m_dtCreate As Date
	Dim m_User As GBasic.GBString

	''' <summary>
	''' The mode must be set before ShowDialog, since Load runs inside ShowDialog and reads m_mode;
	''' the result is OK only if mContinue was set.
	''' </summary>
	Public Function ShowConnect() As System.Windows.Forms.DialogResult
		m_mode = EShowConnect.EConnectSale
		ShowConnect = ShowDialog()
	End Function

	''' <summary>
	''' Stores the date before ShowDialog so that Load can append it to the title and the OK path
	''' can pass it on.
	''' </summary>
	Public Function ShowCreateCashState(ByVal dtCreate As Date) As System.Windows.Forms.DialogResult
		m_mode = EShowConnect.EConnectCreateCashState
		m_dtCreate = dtCreate
		ShowCreateCashState = ShowDialog()
	End Function

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Each mode has its own OK handler; any mode other than sale goes to cash state creation.
	''' </summary>
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		If m_mode = EShowConnect.EConnectSale Then
			DoOkConnectSale()
		Else
			DoOkConnectCashState()
		End If
	End Sub
	''' <summary>
	''' Each check depends on the one before it: the company, then the cash desk model and its
	''' password, then the cashier and their password. A failed check in this nested chain shows
	''' GD.Error and leaves the form open so the user can retry. A failure after the cash state is
	''' created jumps to the label, which shows the error and closes the form with a Cancel result.
	''' </summary>
	Private Sub DoOkConnectCashState()
		Dim szUserCode As New GBasic.GBString
		Dim szCashDeskModelCode As New GBasic.GBString
		Dim szPassword As New GBasic.GBString
		Dim cashier As New GData.GCashier
		Dim dt As New GBasic.GBDate
		Dim bExitOnDestructor As Boolean
		Dim szErrorMessage As String = ""

		Me.Cursor = Cursors.WaitCursor
		szUserCode.Value = VB.Trim(mskUserCode.Text)
		szCashDeskModelCode.Value = VB.Trim(GComboCashDeskModel.BoundText)
		' Reloads the company from the code chosen in the combo and copies its name and dongle
		' flag into the shared UI state.
		If UpgradeSupport.GDataGDGlobal_definst.GD.FindCompany(GGlobal.UI.CompanyCode, GGlobal.UI.Company) Then
            GGlobal.UI.CompanyLabel.Value = GGlobal.UI.Company.Name.Value
            GGlobal.UI.bWithDongle = GGlobal.UI.Company.WithDongle.Value
            If UpgradeSupport.GDataGDGlobal_definst.GD.FindCashDeskModel(GGlobal.UI.CompanyCode, szCashDeskModelCode, GGlobal.UI.CashDeskModel) Then
				szPassword.Value = VB.Trim(mskPassSalePoint.Text)
				If GGlobal.UI.CashDeskModel.Validate(szPassword) Then
					' szPassword is reused: it first holds the sale point password for the model,
					' then the user's own password.
					szPassword.Value = VB.Trim(mskPassword.Text)
                    If UpgradeSupport.GDataGDGlobal_definst.GD.FindCashier(GGlobal.UI.CompanyCode, szUserCode, cashier) Then
                        If cashier.ValidatePassword(szPassword) Then
                            dt.Value = m_dtCreate
                            ' Creates the cash state already stopped, for the requested date and
                            ' the current cash desk.
                            If Not UpgradeSupport.GSaleGSLGlobal_definst.GSL.CreateStoppedSCashState(GGlobal.UI.CompanyCode, szUserCode, szCashDeskModelCode, GGlobal.UI.CashDesk.Code, dt) Then GoTo DoOKCreateCashStateError
                            UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindNextOperation(GGlobal.SOperation)
                            If Not GGlobal.SConfig.Init(szErrorMessage) OrElse Not GGlobal.SConfig.LoadSConfig(szErrorMessage) OrElse Not GGlobal.MTape.Load() Then GoTo DoOKCreateCashStateError
                            ' Connect's result is kept in bExitOnDestructor, which the error path
                            ' reads to decide whether to call Disconnect.
                            bExitOnDestructor = GGlobal.UI.CashDesk.Connect(GGlobal.UI.CashDeskModel, szUserCode, 1)
                            If Not bExitOnDestructor Then GoTo DoOKCreateCashStateError
                            ' The database is locked only after the configuration, the tape and
                            ' the cash desk connection have all succeeded.
                            Call UpgradeSupport.GSaleGSLGlobal_definst.GSL.LockDatabase()
                            mContinue = True
                            Me.Cursor = Cursors.Default
                            Me.Close()
                            Exit Sub
                        End If
                    End If
                End If
			End If
        End If
        GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
        Me.Cursor = Cursors.Default
        Exit Sub

DoOKCreateCashStateError:
        GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
        If bExitOnDestructor Then
            GGlobal.UI.CashDesk.Disconnect(1)
        End If
        Me.Cursor = Cursors.Default
        Me.Close()
    End Sub
    ''' <summary>
    ''' The user, company and model codes go into GSL.SCashState first, because each later lookup
    ''' and cash state call reads them from there. Failures in the outer checks (no configured
    ''' companies, unknown model, wrong model password, failed Connect) show the error and keep the
    ''' form open. Failures after the connection jump to LocalErr, which also closes the form.
    ''' </summary>
    Private Sub DoOkConnectSale()
        Dim szPassword As New GBasic.GBString
        Dim rc As Integer
        Dim dCashNumber As Double
        Dim szErrorMessage As String = ""

        Me.Cursor = Cursors.WaitCursor
        UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CompanyCode.Value = GGlobal.UI.CompanyCode.Value
        UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.UserCode.Value = VB.Trim(mskUserCode.Text)
        UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CashDeskModelCode.Value = VB.Trim(GComboCashDeskModel.BoundText)
        If GGlobal.UI.Company.ConfigCompanys.Count <> 0 Then
            GGlobal.UI.CompanyLabel.Value = GGlobal.UI.Company.Name.Value
            If UpgradeSupport.GDataGDGlobal_definst.GD.FindCashDeskModel(UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CompanyCode, UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CashDeskModelCode, GGlobal.UI.CashDeskModel) Then
                szPassword.Value = VB.Trim(mskPassSalePoint.Text)
                If GGlobal.UI.CashDeskModel.Validate(szPassword) Then
                    szPassword.Value = VB.Trim(mskPassword.Text)
                    ' On success GD.Connect fills GGlobal.UI.Cashier and GGlobal.UI.CashDesk, and
                    ' the cash desk code is copied from there into the cash state.
                    If UpgradeSupport.GDataGDGlobal_definst.GD.Connect(UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CompanyCode, UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.UserCode, szPassword, True, GGlobal.UI.Cashier, GGlobal.UI.CashDesk) Then
                        UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode.Value = GGlobal.UI.CashDesk.Code.Value
                        ' With a dongle company, non-admin cashiers must pass the dongle check,
                        ' and a failed check closes the form without showing GD.Error. Admin
                        ' cashiers skip the check. Without a dongle, the cash desk itself must
                        ' allow sales.
                        If GGlobal.UI.Company.WithDongle.Value Then
                            If Not GGlobal.UI.Cashier.IsAdmin() Then
                                GGlobal.UI.bWithDongle = True
                                If Not UpgradeSupport.GBasicGBGlobal_definst.GB.Dongle.CheckDongleMsgBox(CShort(GGlobal.UI.CompanyCode.Value)) Then
                                    Me.Close()
                                    Exit Sub
                                End If
                            End If
                        Else
                            If Not GGlobal.UI.CashDesk.Sale.Value Then
                                UpgradeSupport.GDataGDGlobal_definst.GD.Error.message.Message = GGlobal.MMessage.FindMessage(CType(MyDomain, Integer), ELabel.ENoSaleCashDesk)
                                UpgradeSupport.GDataGDGlobal_definst.GD.Error.Info = UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode.Value
                                GoTo LocalErr
                            End If
                        End If
                        ' Whatever the dongle outcome, the cashier needs the "SSale" privilege;
                        ' the error info carries the user code.
                        If Not GGlobal.UI.Cashier.Allow("SSale") Then
                            UpgradeSupport.GDataGDGlobal_definst.GD.Error.message.Message = GGlobal.MMessage.FindMessage(CType(MyDomain, Integer), ELabel.ENoSalePrivilege)
                            UpgradeSupport.GDataGDGlobal_definst.GD.Error.Info = UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.UserCode.Value
                            GoTo LocalErr
                        End If
                        ' Makes sure a sale cash desk record exists for this company and cash
                        ' desk, and adds it when missing.
                        If Not GGlobal.MSCashDesk.FindSCashDesk(GGlobal.UI.CompanyCode, GGlobal.UI.CashDesk.Code, GGlobal.SCashDesk) Then
                            GGlobal.SCashDesk.CompanyCode.Value = GGlobal.UI.CompanyCode.Value
                            GGlobal.SCashDesk.CashDeskCode.Value = GGlobal.UI.CashDesk.Code.Value
                            If Not GGlobal.SCashDesk.AddNew(True) Then GoTo LocalErr
                        End If
                        ' Reuses an open cash state for the same company, user, model and cash
                        ' desk when one exists. Its control record is updated if found by internal
                        ' reference, or else added with a freshly calculated turnover.
                        If UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsExistCurrentSCashState(UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CompanyCode, UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.UserCode, UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CashDeskModelCode, UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode) Then
                            If Not UpgradeSupport.GSaleGSLGlobal_definst.GSL.GetCurrentSCashState(UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CompanyCode, UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.UserCode, UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CashDeskModelCode, UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode) Then
                                GoTo LocalErr
                            End If
                            If GGlobal.MSCashStateControl.FindSCashStateControlFromInternalRef(UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CompanyCode, UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.InternalRef, GGlobal.SCashStateControl) Then
                                If Not GGlobal.SCashStateControl.Update(True) Then GoTo LocalErr
                            Else
                                ' dCashNumber is passed in both output positions; whatever
                                ' CalculateTurnOver leaves in it becomes the control record's
                                ' turnover.
                                UpgradeSupport.GSaleGSLGlobal_definst.GSL.CalculateTurnOver(UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency, Nothing, dCashNumber, dCashNumber, False)
                                GGlobal.SCashStateControl.TurnOver.Value = dCashNumber
                                If Not GGlobal.SCashStateControl.AddNew(True) Then GoTo LocalErr
                            End If
                        Else
                            ' With no current cash state, a new one is created and its ticket
                            ' range is started from the next ticket number.
                            If Not UpgradeSupport.GSaleGSLGlobal_definst.GSL.CreateCurrentSCashState(UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CompanyCode, UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.UserCode, UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CashDeskModelCode, UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode) Then
                                GoTo LocalErr
                            End If
                            If GGlobal.MSCashStateControl.FindNumFirstTicket(UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CompanyCode, UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.UserCode, UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CashDeskModelCode, UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode, rc) Then
                                ' The last ticket number is one below the first, so the range
                                ' starts empty: if rc is 120, the first ticket is 120 and the last
                                ' is 119.
                                UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.NumFirstTicket = rc
                                UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.NumLastTicket = rc - 1
                                Call UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.Update(True, False)
                            End If
                            If Not GGlobal.SCashStateControl.AddNew(True) Then GoTo LocalErr
                        End If
                        ' Loads the next operation, then the configuration and the tape; the
                        ' OrElse chain stops at the first step that fails.
                        UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindNextOperation(GGlobal.SOperation)
                        If Not GGlobal.SConfig.Init(szErrorMessage) OrElse Not GGlobal.SConfig.LoadSConfig(szErrorMessage) OrElse Not GGlobal.MTape.Load() Then GoTo LocalErr
                        ' The anti-piracy check runs only when the trimmed, case-insensitive GPath
                        ' equals GCurrentPath. If the check fails, a message box is shown and End
                        ' terminates the whole application, not just this form.
                        If VB.UCase(VB.Trim(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath)) = VB.UCase(VB.Trim(UpgradeSupport.GBasicGBGlobal_definst.GB.GCurrentPath)) Then
                            If Not GGlobal.SCashDesk.CheckAgainstPiracy Then
                                Dim sMsg As String = GGlobal.MMessage.FindMessage(CType(MyDomain, Integer), ELabel.ECheckAgainstPiracy)
                                Dim sTitle As String = GGlobal.MMessage.FindMessage(CType(MyDomain, Integer), ELabel.ECheckAgainstPiracyTitle)
                                Call GUI.GMessageBox.Exclamation(sMsg, sTitle)
                                End
                            End If
                        End If
                        ' Supports are loaded before the cash desk connects, and either failure
                        ' goes to LocalErr.
                        If Not LoadSupport() Then GoTo LocalErr
                        If Not GGlobal.UI.CashDesk.Connect(GGlobal.UI.CashDeskModel, GGlobal.UI.Cashier.Code) Then GoTo LocalErr
                        mContinue = True
                        Me.Cursor = Cursors.Default
                        Me.Close()
                        Exit Sub
                    End If
                End If
            End If
        End If
        Me.Cursor = Cursors.Default
        GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error)
        Exit Sub

LocalErr:
        Me.Cursor = Cursors.Default
        GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Focus goes to the company combo when several companies exist. With a single company it goes
    ''' to the sale point password when the user and model fields are prefilled and locked,
    ''' otherwise to the model combo. On Error Resume Next ignores any failure while setting focus.
    ''' </summary>
    Private Sub frmConnect_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        On Error Resume Next
        If UpgradeSupport.GDataGDGlobal_definst.GD.NumberOfCompany = 1 Then
            If GGlobal.UI.CashdeskConnection Then
                Call UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(CType((mskPassSalePoint), System.Windows.Forms.Control))
            Else
                Call UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(CType((GComboCashDeskModel), System.Windows.Forms.Control))
            End If
        Else
            Call UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(CType((GComboCompany), System.Windows.Forms.Control))
        End If
        ' In performance test mode the dialog fills in fixed user and model codes and presses OK
        ' by itself.
        If GGlobal.bTestPerformanceMode Then
            mskUserCode.Text = "AA"
            GComboCashDeskModel.Text = "PV"
            cmdOK.PerformClick()
        End If
    End Sub

	''' <summary>
	''' Sets the title and icon, adds the date in create mode, and loads the company combo and
	''' captions. The cash desk model combo is filled later, by GComboCompany_Change, once a company
	''' is set.
	''' </summary>
	Private Sub frmConnect_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim szLockKey As New GBasic.GBString
		Dim cashdesk As New GData.GCashDesk
		Dim dt As GBasic.GBDate

        mContinue = False
        Me.Text = UpgradeSupport.GGPLApplication_definst.GetApplicationTitle(GPLApplication.ApplicationEnum.ApplicationWKstationConnect)
        If m_mode = EShowConnect.EConnectCreateCashState Then
            dt = New GBasic.GBDate(m_dtCreate)
            Me.Text = Me.Text & " : " & GGlobal.MMessage.FindMessage(CType(MyDomain, Integer), ELabel.ECreateEmptyCashState) & " : " & dt.DateFormatString()
        End If
        Me.Icon = UpgradeSupport.GGPLApplication_definst.GetApplicationIcon(GPLApplication.ApplicationEnum.ApplicationWKstationConnect)
        GGlobal.OpenAdj = False
		LoadComboCompany()
		LoadMessage()
        ' In sale mode on a cash desk connection, the cash desk found through the machine lock key
        ' fills in both the user code and the model code, and both fields are disabled.
        If GGlobal.UI.CashdeskConnection And (m_mode = EShowConnect.EConnectSale) Then
            Call UpgradeSupport.GBasicGBGlobal_definst.GB.LockKey(szLockKey)
            Call UpgradeSupport.GDataGDGlobal_definst.GD.FindCashDeskWithLockKey(GGlobal.UI.CompanyCode, szLockKey, cashdesk)
            mskUserCode.Text = VB.Trim(cashdesk.Code.Value)
            mskUserCode.GEnabled = False
            mskUserCode.TabStop = False
            GComboCashDeskModel.BoundText = VB.Trim(cashdesk.Code.Value)
            GComboCashDeskModel.GEnabled = False
            GComboCashDeskModel.TabStop = False
        End If
	End Sub

	Private Sub frmConnect_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        ' Converting mContinue here means every way of closing the form, including the title bar,
        ' returns Cancel unless an OK path completed.
        Me.DialogResult = CType(IIf(mContinue, System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Cancel), System.Windows.Forms.DialogResult)
    End Sub
    Private Sub LoadMessage()
        lblCompany.Text = GGlobal.MMessage.FindMessage(CType(MyDomain, Integer), ELabel.ECompany)
        fraCashdeskModel.Text = GGlobal.MMessage.FindMessage(CType(MyDomain, Integer), ELabel.EfraCashdeskModel)
        lblCashDeskModelCode.Text = GGlobal.MMessage.FindMessage(CType(MyDomain, Integer), ELabel.ECashDeskModelCode)
        lblPassSalePoint.Text = GGlobal.MMessage.FindMessage(CType(MyDomain, Integer), ELabel.ECashdeskModelPassword)
        fraUser.Text = GGlobal.MMessage.FindMessage(CType(MyDomain, Integer), ELabel.EfraUser)
        lblUserCode.Text = GGlobal.MMessage.FindMessage(CType(MyDomain, Integer), ELabel.EUserCode)
        lblPassword.Text = GGlobal.MMessage.FindMessage(CType(MyDomain, Integer), ELabel.EUserPassword)
        cmdOK.Text = GGlobal.MMessage.FindMessage(CType(MyDomain, Integer), ELabel.EOK)
        cmdCancel.Text = GGlobal.MMessage.FindMessage(CType(MyDomain, Integer), ELabel.ECancel)
    End Sub

    ''' <summary>
    ''' Selects the companies matched by the ConfigCompanys condition and calls LoadSupports for
    ''' each of them. The loop stops at the first failure, and that failure is returned. A
    ''' successful query that returns no rows also returns True.
    ''' </summary>
    Private Function LoadSupport() As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim iNbrRecord As Integer
        Dim sSQLQuery As String
        Dim cpyCode As New GBasic.GBString
        Dim cpyName As New GBasic.GBString
        Dim bResult As Boolean = True

        sSQLQuery = " SELECT LTRIM(rtrim(Code)) AS tCode,Code+' '+Name AS CodeName"
        sSQLQuery = sSQLQuery & " FROM Company "
        ' VBToSQLEgal supplies the comparison fragment that follows the column name.
        sSQLQuery = sSQLQuery & " WHERE Code" & GGlobal.UI.Company.ConfigCompanys.VBToSQLEgal
        sSQLQuery = sSQLQuery & " ORDER BY Code"
		bResult = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(sSQLQuery, rs, iNbrRecord)

        If bResult And (iNbrRecord > 0) Then
            Do While Not (rs.EOF Or (bResult = False))
                cpyCode.SQLToVB(rs.rdoColumns("tCode").Value)
                cpyName.SQLToVB(rs.rdoColumns("CodeName").Value)
                bResult = GGlobal.MGUISale.LoadSupports(cpyCode, cpyName)
                rs.MoveNext()
            Loop
            rs.Close()
        End If
        LoadSupport = bResult
    End Function

    ''' <summary>
    ''' Lists every company, bound by trimmed code and shown as code plus name. With exactly one
    ''' company, that company is preselected and the combo is disabled.
    ''' </summary>
    Private Sub LoadComboCompany()
        Dim szSQL As String
        szSQL = " Select ltrim(rtrim(Code)) as CCode,Code+' '+Name As CodeLabel"
		szSQL = szSQL & " from Company "
		szSQL = szSQL & " order by Code"
		GComboCompany.DSN = UpgradeSupport.GDataGDGlobal_definst.GD.DSN
		GComboCompany.SQL = szSQL
		GComboCompany.BoundColumn = "CCode"
		GComboCompany.ListField = "CodeLabel"
		If UpgradeSupport.GDataGDGlobal_definst.GD.NumberOfCompany = 1 Then
			GComboCompany.BoundText = UpgradeSupport.GDataGDGlobal_definst.GD.CompanyCode.Value
			GComboCompany.GEnabled = False
		End If
	End Sub
	''' <summary>
	''' Looks up the local cash desk through the machine lock key, if one is obtained. When that
	''' cash desk has sale profiles, only the models linked to it through CashDeskSaleProfile are
	''' listed. Otherwise every model of the current company is listed.
	''' </summary>
	Private Sub LoadComboCashDeskModel()
		Dim szSQL As String
		Dim szLockKey As New GBasic.GBString
		Dim cashdesk As New GData.GCashDesk
		Dim theCashDeskSaleProfile As List(Of GBasic.GCodeAndCompany)
		If UpgradeSupport.GBasicGBGlobal_definst.GB.LockKey(szLockKey) Then
			Call UpgradeSupport.GDataGDGlobal_definst.GD.FindCashDeskWithLockKey(GGlobal.UI.CompanyCode, szLockKey, cashdesk)
		End If
		theCashDeskSaleProfile = cashdesk.GetSaleProfiles
		If (Not theCashDeskSaleProfile Is Nothing) AndAlso (theCashDeskSaleProfile.Count > 0) Then
			szSQL = "SELECT LTRIM(rtrim(C.Code)) AS CCode,C.Code+' '+C.Label AS CodeLabel"
			szSQL = szSQL & " FROM CashDeskModel C, CashDeskSaleProfile P"
			szSQL = szSQL & " WHERE C.CompanyCode" & GGlobal.UI.Company.Code.VBtoSQLEgal
			szSQL = szSQL & " AND P.CompanyCode = C.CompanyCode"
			szSQL = szSQL & " AND P.CashDesk_Code" & cashdesk.Code.VBtoSQLEgal
			szSQL = szSQL & " AND P.CashDeskModel_CompanyCode = C.CompanyCode"
			szSQL = szSQL & " AND P.CashDeskModel_Code = C.Code"
			szSQL = szSQL & " ORDER BY Code"
		Else
			szSQL = "SELECT LTRIM(rtrim(Code)) AS CCode,Code+' '+Label AS CodeLabel"
			szSQL = szSQL & " FROM CashDeskModel "
			szSQL = szSQL & " WHERE CompanyCode" & GGlobal.UI.Company.Code.VBtoSQLEgal
			szSQL = szSQL & " ORDER BY Code"
		End If
		GComboCashDeskModel.DSN = UpgradeSupport.GDataGDGlobal_definst.GD.DSN
		GComboCashDeskModel.SQL = szSQL
		GComboCashDeskModel.BoundColumn = "CCode"
		GComboCashDeskModel.ListField = "CodeLabel"
	End Sub

	''' <summary>
	''' Changing the company updates the shared company code and record, then rebuilds the model
	''' list for that company.
	''' </summary>
	Private Sub GComboCompany_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboCompany.Change
		GGlobal.UI.CompanyCode.Value = GComboCompany.BoundText
		Call UpgradeSupport.GDataGDGlobal_definst.GD.FindCompany(GGlobal.UI.CompanyCode, GGlobal.UI.Company)
		LoadComboCashDeskModel()
	End Sub
End Class
