' Dialog for choosing where the configuration is saved: the shared GUISale.ini, a file named after
' the cash-desk model code, or one named after the cashier code. Loading sets Cancel to True,
' disables each option the cashier lacks the matching right for, and fills captions from message
' group 23. Activation focuses the option matching frmConfig.ConnectName when permitted. OK clears
' Cancel, sets FileName from the checked option and closes, leaving both public fields as the
' result.
Imports GUI
Friend Class frmSaveConfig
	Inherits System.Windows.Forms.Form
	
	'Text for message box
	Private Enum ELabel
		''' <summary>
		''' Each value is a message index within group 23, passed to FindMessage in loadMessage.
		''' </summary>
		EmnuTitle = 0
		ECashDesk = 1
		EUser = 2
		EmnuOk = 3
		EmnuCancel = 4
        ECashDeskModel = 5
    End Enum
	
	
	'File where to save
	Public FileName As String
	
	'Do we cancel the Screen
	Public Cancel As Boolean
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		
		' Cancel becomes False even if no option is checked, in which case FileName keeps its
		' previous value.
		Cancel = False
		
		If optCashDeskModel.Checked Then FileName = GGlobal.UI.CashDeskModel.Code.Value & ".ini"
		
		If optCashDesk.Checked Then FileName = "GUISale.ini"
		
		' For example, a cashier code of C1 gives C1.ini.
		If optUser.Checked Then FileName = GGlobal.UI.Cashier.Code.Value & ".ini"
		
		Me.Close()
		
	End Sub
	
	Private Sub frmSaveConfig_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		
        ' Any error here is ignored, so activation never fails.
        On Error Resume Next
        ' Cash-desk file is tested before the model file; if neither matches or is allowed, the
        ' user option is focused when permitted.
        If (frmConfig.ConnectName = "GUISale.ini") And (GGlobal.UI.Cashier.Allow("SSCashDeskConfigurationUpd")) Then
            UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(optCashDesk)
        ElseIf (frmConfig.ConnectName = GGlobal.UI.CashDeskModel.Code.Value & ".ini") And GGlobal.UI.Cashier.Allow("SSCashDeskModelConfigurationUpd") Then
            UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(optCashDeskModel)
        ElseIf (GGlobal.UI.Cashier.Allow("SSUserConfigurationUpd")) Then
            UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(optUser)
        End If

	End Sub
	
	Private Sub frmSaveConfig_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        
        ' Starts True so any close other than through cmdOK reports a cancel.
        Cancel = True

        ' Allow Some operations
        AllowServices()
        ' Load Form's Message
		loadMessage()
        
	End Sub
	
    ' Load Form's Message
    '   Method : loadMessage
    ' Purpose : load the message from Table
    '    Date : 01/07/06
	Private Sub loadMessage()
        Me.Text = GGlobal.MMessage.FindMessage(23, ELabel.EmnuTitle) & " ..."
        optCashDeskModel.Text = GGlobal.MMessage.FindMessage(23, ELabel.ECashDeskModel)
        optCashDesk.Text = GGlobal.MMessage.FindMessage(23, ELabel.ECashDesk)
        optUser.Text = GGlobal.MMessage.FindMessage(23, ELabel.EUser)
        cmdOK.Text = GGlobal.MMessage.FindMessage(23, ELabel.EmnuOk)
        cmdCancel.Text = GGlobal.MMessage.FindMessage(23, ELabel.EmnuCancel)
    End Sub
	
	Private Sub AllowServices()
		If GGlobal.UI.Cashier.Allow("SSCashDeskModelConfigurationUpd") = False Then
			optCashDeskModel.Enabled = False
		End If
        If GGlobal.UI.Cashier.Allow("SSUserConfigurationUpd") = False Then
            optUser.Enabled = False
        End If
        If GGlobal.UI.Cashier.Allow("SSCashDeskConfigurationUpd") = False Then
            optCashDesk.Enabled = False
        End If

	End Sub
	
	
End Class
