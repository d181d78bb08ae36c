' Login dialog for the adjustment application. On load it sets the title and icon, loads the
' captions and fills the company combo from the Company table. OK looks up the company, connects
' with the user code and password, and checks the cashier's "SAdjustment" right. For non-admin
' cashiers of dongle-protected companies it also runs a dongle check. Results are stored in the
' shared GGlobal.UI state, and mContinue, False from load onward, decides on close whether the
' dialog returns OK or Cancel.
Option Strict Off
Option Explicit On
Friend Class frmConnectAdj
	Inherits System.Windows.Forms.Form
	'-------------------------------------------------------------------------------
	'- Description     : Connection Adjustment Form
	'-------------------------------------------------------------------------------


	'-------------------------------------------------------------------------------
	'- ELabel   Enumeration
	'-
	'- Description :
	'-    Enumeration for Label FrmConnect
	'-------------------------------------------------------------------------------
	Private Enum ELabel
		''' <summary>
		''' Each value is the message number LoadMessage looks up in MyDomain, so renumbering
		''' changes the caption shown.
		''' </summary>
		ELOK = 1
		ELCancel = 2
		ELlblPassword = 3
		ELlblUserCode = 4
		ELlblCompanyCode = 5
		ELFraUser = 6
	End Enum

	Const MyDomain As GDeclaration.EUISaleDomain = GDeclaration.EUISaleDomain.EUISDConnectAdj
	Private mContinue As Boolean

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

		Me.Close()

	End Sub

	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

		Dim TmpUserCode As New GBasic.GBString
		Dim TmpPassword As New GBasic.GBString
		Dim Connected As Boolean = True

		GGlobal.UI.CompanyCode.Value = GComboExp.Text
		TmpUserCode.Value = mskUserCode.Text
		TmpPassword.Value = mskPassword.Text

		' Each later step runs only while Connected is still True, so the first failure skips the
		' rest and GD.Error reports it.
		Connected = GDataGDGlobal_definst.GD.FindCompany(GGlobal.UI.CompanyCode, GGlobal.UI.Company)

		If Connected Then
			GGlobal.UI.CompanyLabel.Value = GGlobal.UI.Company.Name.Value
			Connected = GDataGDGlobal_definst.GD.Connect(GGlobal.UI.CompanyCode, TmpUserCode, TmpPassword, True, GGlobal.UI.Cashier, GGlobal.UI.CashDesk)
		End If

		'Level of security
		If Connected Then Connected = GGlobal.UI.Cashier.Allow("SAdjustment")

		' A failed login keeps the form open for another try, and mContinue stays False.
		If Not (Connected) Then
			GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, False)
			Exit Sub
		End If

		mContinue = True


		'Connection to the dongle
		If (GGlobal.UI.Company.WithDongle.Value And Not GGlobal.UI.Cashier.IsAdmin) Then
			' Admin cashiers skip this check. For others, the dongle result replaces mContinue, so
			' a failed check closes the form with Cancel.
			GGlobal.UI.bWithDongle = True
			mContinue = GBasicGBGlobal_definst.GB.Dongle.CheckDongleMsgBox(GGlobal.UI.CompanyCode.Value)
		End If

		'close the form . A wait message will be shown when the main form load 
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

		Me.Close()

	End Sub


	Private Sub frmConnectAdj_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

		' Focus errors are ignored so activation never raises.
		On Error Resume Next

		' When the count is not exactly one, the user must pick a company first. With one company,
		' LoadCombo has already chosen it, so focus goes to the user code.
		If GDataGDGlobal_definst.GD.NumberOfCompany <> 1 Then
			'Set Focus on Company field
			GUIGUIGlobal_definst.GU.SetFocus(GComboExp)
		Else
			'Set Focus on User code
			GUIGUIGlobal_definst.GU.SetFocus(mskUserCode)
		End If

	End Sub
	Private Sub frmConnectAdj_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		GGlobal.OpenAdj = True
		mContinue = False

		'set the language
		Me.Text = GGPLApplication_definst.GetApplicationTitle(GPLApplication.ApplicationEnum.EAPAdj)
		Me.Icon = GGPLApplication_definst.GetApplicationIcon(GPLApplication.ApplicationEnum.EAPAdj)

		'Loading Form
		LoadMessage()
		LoadCombo()

	End Sub


	'--------------------------------------------------------------------------
	' - frmConnect : Form_Unload
	'--------------------------------------------------------------------------
	Private Sub frmConnectAdj_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed

		' Closing by any route, including Cancel or the window's close box, passes through here,
		' so only a completed OK path returns DialogResult.OK.
		Me.DialogResult = CInt(IIf(mContinue, System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Cancel))

	End Sub

	'-------------------------------------------------------------------------------
	' Chargement des Labels de la form
	'-------------------------------------------------------------------------------
	' Création : 12/06/2000
	'-------------------------------------------------------------------------------
	Private Sub LoadMessage()

		cmdOK.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELOK)
		cmdCancel.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELCancel)
		lblPassword.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELlblPassword)
		lblUserCode.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELlblUserCode)
		lblCompanyCode.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELlblCompanyCode)
		fraUser.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELFraUser)

	End Sub

	Private Sub LoadCombo()

		Dim OneSql As String

		' The trimmed code is the bound value, while the list shows the code followed by the name.
		OneSql = " Select ltrim(rtrim(Code)) as CCode,Code+' '+Name As CodeLabel"
		OneSql = OneSql & " from Company "
		OneSql = OneSql & " order by Code,Name"

		GComboExp.DSN = GDataGDGlobal_definst.GD.DSN
		GComboExp.SQL = OneSql
		GComboExp.BoundColumn = "CCode"
		GComboExp.ListField = "CodeLabel"

		If GDataGDGlobal_definst.GD.NumberOfCompany = 1 Then

			' The only company is preselected and the combo locked, so OK always uses that code.
			GComboExp.BoundText = GDataGDGlobal_definst.GD.CompanyCode.Value
			GComboExp.GEnabled = False

		End If

	End Sub
End Class
