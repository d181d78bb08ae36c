' Collects a customer's name, address lines, post code, town and comment in a dialog. On load it
' clears the inputs and sets captions from message group 52. OK copies each text box into
' CustomerCapture and leaves Cancel False, while Cancel sets it True. Callers read both fields
' after the form closes.
Option Strict Off
Option Explicit On
Friend Class frmCustomerCapture
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Created with the form; only OK writes its field values, so a cancelled dialog leaves them
	''' unchanged.
	''' </summary>
	Public CustomerCapture As New GSCustomerCapture
	Public Cancel As Boolean

	''' <summary>
	''' Each value is the item index passed with group 52 to FindMessage.
	''' </summary>
	Private Enum ELabel
		ETitle = 0
		ElblName = 1
		EfraAdress = 2
		ElblPostCode = 3
		ElblTown = 4
		EOK = 5
		ECancel = 6
	End Enum

	Private Sub LoadMessage()

		Me.Text = GGlobal.MMessage.FindMessage(52, ELabel.ETitle)
		lblName.Text = GGlobal.MMessage.FindMessage(52, ELabel.ElblName)
		fraAdress.Text = GGlobal.MMessage.FindMessage(52, ELabel.EfraAdress)
		lblPostCode.Text = GGlobal.MMessage.FindMessage(52, ELabel.ElblPostCode)
		lblTown.Text = GGlobal.MMessage.FindMessage(52, ELabel.ElblTown)
		cmdOK.Text = GGlobal.MMessage.FindMessage(52, ELabel.EOK)
		cmdCancel.Text = GGlobal.MMessage.FindMessage(52, ELabel.ECancel)

	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

		Cancel = True

		Me.Close()

	End Sub

	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click


		CustomerCapture.Name.Value = mskName.Text
		CustomerCapture.Address1.Value = mskAdress1.Text
		CustomerCapture.Address2.Value = mskAdress2.Text
		CustomerCapture.Address3.Value = mskAdress3.Text
		CustomerCapture.PostCode.Value = mskPostCode.Text
		CustomerCapture.Town.Value = mskTown.Text
		CustomerCapture.Comment.Value = mskComment.Text


		Cancel = False

		Me.Close()

	End Sub

	Private Sub frmCustomerCapture_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		' Closing by the title bar keeps this False without copying any fields.
		Cancel = False

		LoadMessage()

		mskName.Text = ""
		mskAdress1.Text = ""
		mskAdress2.Text = ""
		mskAdress3.Text = ""
		mskPostCode.Text = ""
		mskTown.Text = ""
		mskComment.Text = ""

	End Sub


End Class
