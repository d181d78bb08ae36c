' Modal dialog that asks for a user code and password, checks them through the cashier connection
' and requires the "SSCancel" right. ShowConnect opens it, waits until it closes and returns
' bConnectOK, which only the OK handler sets, after both checks pass. On success the connected
' cashier is also stored in GGlobal.UI.SuperCashier. Captions come from the message tables at
' load.
Option Strict Off
Option Explicit On

Public Class frmConnectSuper
    Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' The numeric values serve as message ids within this form's domain, so reordering the members
	''' changes which texts are looked up.
	''' </summary>
	Private Enum ELabel
		ETitle
        EfraUser
        EUserPassword
        EUserCode
        ENoCancelPrivilege
    End Enum

    Const MyDomain As GDeclaration.EUISaleDomain = GDeclaration.EUISaleDomain.EUISDConnectSuper
    ''' <summary>
    ''' Stays False on Cancel or when the window is closed any other way.
    ''' </summary>
    Dim bConnectOK As Boolean

    Public Shared Function ShowConnect() As Boolean
        ' Creer une nouvelle instance dynamique de la feuille
        Dim MyForm As New frmConnectSuper()
        MyForm.ShowDialog()
        ' Read before Dispose; a modal form closed with Close is hidden, not disposed, so the
        ' field is still readable here.
        ShowConnect = MyForm.bConnectOK
        MyForm.Dispose()
    End Function
	
	Private Sub frmConnect_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
        LoadMessage()
        Me.Icon = frmSale.DefInstance.Icon

    End Sub
	
	Private Sub LoadMessage()
		
        Me.Text = GGlobal.MMessage.FindMessage(GDeclaration.EUISaleDomain.EUISDConnectSuper, ELabel.ETitle)
        Me.fraUser.Text = GGlobal.MMessage.FindMessage(GDeclaration.EUISaleDomain.EUISDConnectSuper, ELabel.EfraUser)
        Me.lblUserCode.Text = GGlobal.MMessage.FindMessage(GDeclaration.EUISaleDomain.EUISDConnectSuper, ELabel.EUserCode)
        Me.lblPassword.Text = GGlobal.MMessage.FindMessage(GDeclaration.EUISaleDomain.EUISDConnectSuper, ELabel.EUserPassword)
        Me.cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ECancel)
        Me.cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EOk)

	End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim cashi As New GData.GCashier

        ' Code and password are trimmed first; on failure the error is shown and the dialog stays
        ' open for another try.
        If Not UpgradeSupport.GDataGDGlobal_definst.GD.ConnectCashier(GGlobal.UI.CompanyCode, New GBasic.GBString(Trim(Me.mskUserCode.Text)), New GBasic.GBString(Trim(Me.mskPassword.Text)), cashi) Then
            GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
            Exit Sub
        End If


        ' Valid credentials alone are refused unless the cashier holds the SSCancel right.
        If Not cashi.Allow("SSCancel") Then
            MsgBox(GGlobal.MMessage.FindMessage(GDeclaration.EUISaleDomain.EUISDConnectSuper, ELabel.ENoCancelPrivilege), MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If


        ' Set only after both checks pass, so a failed attempt leaves the previous supervisor
        ' unchanged.
        GGlobal.UI.SuperCashier = cashi
        bConnectOK = True
        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.Close()

    End Sub

End Class
