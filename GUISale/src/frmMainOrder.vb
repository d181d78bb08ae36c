''' <summary>
''' Shows a small menu dialog offering order, payment or follow-up, with captions read from message
''' group 68. Each button stores its choice in Action and closes the form. Load first resets Action
''' to Cancel, so closing any other way, including Escape, leaves Cancel as the result.
''' </summary>
Friend Class frmMainOrder
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The choice made in the dialog; it stays Cancel unless one of the three buttons was clicked.
    ''' </summary>
    Public Action As MainOrderAction
    Public Enum MainOrderAction
        Cancel
        Order
        Payment
        FollowUp
    End Enum

    ''' <summary>
    ''' Values are message indexes within group 68 and must match the stored captions.
    ''' </summary>
    Private Enum EfrmMainOrder
        ETitle = 0

        EcmdOrder = 1
        EcmdPayment = 2
        EcmdFollowUp = 3

    End Enum

    Private Sub frmMainOrder_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Reset on every load, so a reused instance does not report an earlier choice.
        Me.Action = MainOrderAction.Cancel
        Call Me.LoadMessage()

    End Sub

    Private Sub LoadMessage()

        Me.Text = MMessage.FindMessage(68, EfrmMainOrder.ETitle)
        Me.cmdOrder.Text = MMessage.FindMessage(68, EfrmMainOrder.EcmdOrder)
        Me.cmdFollowUp.Text = MMessage.FindMessage(68, EfrmMainOrder.EcmdFollowUp)
        Me.cmdPayment.Text = MMessage.FindMessage(68, EfrmMainOrder.EcmdPayment)

    End Sub

    Private Sub cmdFollowUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFollowUp.Click

        Me.Action = MainOrderAction.FollowUp
        Me.Close()

    End Sub

    Private Sub cmdOrder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOrder.Click

        Me.Action = MainOrderAction.Order
        Me.Close()

    End Sub

    Private Sub cmdPayment_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPayment.Click

        Me.Action = MainOrderAction.Payment
        Me.Close()

    End Sub

    Private Sub cmdCancel_Click()

        Me.Close()

    End Sub

    Private Sub frmMainOrder_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Escape closes without touching Action, so the result stays Cancel.
        If eventArgs.KeyData = System.Windows.Forms.Keys.Escape Then
            Close()
        End If

    End Sub

End Class
