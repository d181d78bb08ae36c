' Lets the user edit a free-text remark held in the public Reason object. The caller must set
' Reason before the form loads, because Load copies it into the text box. OK writes back at most
' the first 128 characters into that same object and then closes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmStartCashRemark
	Inherits System.Windows.Forms.Form
	Public Reason As GBasic.GBString
	
    Private Enum ELabel
        ETitle
        ELOK
    End Enum
	

    Private Sub loadMessage()
        Me.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDStartCashRemark, ELabel.ETitle)
        CmndOK.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDStartCashRemark, ELabel.ELOK)
    End Sub

    Private Sub CmndOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmndOK.Click
        Reason.Value = VB.Left(Me.TxtRemark.Text, 128)
        Me.Close()
    End Sub

    Private Sub FrmStartCashRemark_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        loadMessage()
        Me.TxtRemark.Text = Reason.Value
    End Sub
End Class
