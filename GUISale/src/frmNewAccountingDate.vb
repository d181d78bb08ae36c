' Dialog that asks for an accounting date, prefilled from CalendarDate, and closes on OK only if
' the text parses and falls within the configured start and end dates. After it closes, the caller
' reads the result from NewDate. The caller reads cal to tell cases apart: cal is true after
' Cancel or when the entered text matches CalendarDate's formatted string.
Option Strict Off
Option Explicit On

Friend Class frmNewAccountingDate
	Inherits System.Windows.Forms.Form
	Public NewDate As New GBasic.GBDate
	Public CalendarDate As New GBasic.GBDate
	Public cal As Boolean
	
	''' <summary>
	''' Ordinal values index messages in group 55, so reordering members changes which text
	''' loadMessage and cmdOk_Click show.
	''' </summary>
	Private Enum ELabel
		ETitle
		ElblDate
		EmnuOk
		EmnuCancel
		Eerrdate
        Eerrdatetitle
	End Enum
	
	Private Sub loadMessage()
		Text = GGlobal.MMessage.FindMessage(55, ELabel.ETitle)
		lblDate.Text = GGlobal.MMessage.FindMessage(55, ELabel.ElblDate)
        cmdOk.Text = GGlobal.MMessage.FindMessage(55, ELabel.EmnuOk)
		cmdCancel.Text = GGlobal.MMessage.FindMessage(55, ELabel.EmnuCancel)
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		cal = True
		Me.Close()
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		If IsDate(mskAccountingDate.Text) Then
			If mskAccountingDate.Text = CalendarDate.DateFormatString() Then
				cal = True
			End If
			
			NewDate.Value = CDate(mskAccountingDate.Text)
			
			' Both bounds are inclusive. NewDate already holds the parsed value even when it is
			' rejected, so the box is rewritten with that date reformatted.
			If NewDate.IsInfOrEgalTo(UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.EndDate) And NewDate.IsSupOrEgalTo(UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.StartDate) = True Then
				Me.Close()
			Else
                GUI.GMessageBox.Exclamation(GGlobal.MMessage.FindMessage(55, ELabel.Eerrdate), GGlobal.MMessage.FindMessage(55, ELabel.Eerrdatetitle))
                mskAccountingDate.Text = NewDate.DateFormatString
				mskAccountingDate.Focus()
			End If
			
		Else
			' Unparseable text is replaced with the previous NewDate value.
			mskAccountingDate.Text = NewDate.DateFormatString
			mskAccountingDate.Focus()
		End If
	End Sub
	
	Private Sub frmNewAccountingDate_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		mskAccountingDate.Focus()
	End Sub
	
	Private Sub frmNewAccountingDate_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
		pctAccountingDate.BackColor = System.Drawing.SystemColors.Control
		loadMessage()
		mskAccountingDate.Text = CalendarDate.DateFormatString
		UpdateContext()
		' Reset on each load so cal from an earlier use does not carry over.
		cal = False
	End Sub
	
	Private Sub UpdateContext()
		cmdOk.Enabled = Trim(mskAccountingDate.Text) <> ""
	End Sub
	
	Private Sub mskAccountingDate_Change(ByVal Sender As Object, ByVal e As System.EventArgs) Handles mskAccountingDate.Change
		
		' Blank or NODATE text is not validated here; other unparseable text pulls focus back to
		' the box.
		If Trim(mskAccountingDate.Text) <> "" And Trim(mskAccountingDate.Text) <> UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE Then
			If Not IsDate(mskAccountingDate.Text) Then mskAccountingDate.Focus()
		End If
		UpdateContext()
	End Sub
End Class
