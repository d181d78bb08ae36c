Imports GBasic
Imports GGCLient

''' <summary>
''' The payment order list: the payment orders of a company waiting to be encashed and those
''' encashed. Waiting ones can be encashed, encashed ones have their encashment cancelled. The
''' choice is handed to the engine (GGC.EncashPaymentOrderList, CancelPaymentOrderList) and the
''' window closes with OK.
''' </summary>
Friend Class frmPaymentOrderList
    Inherits Form

    ''' <summary>
    ''' The company whose payment orders are listed. It is passed to FindPaymentOrders for both work
    ''' tables.
    ''' </summary>
    Private ReadOnly m_CompanyCode As GBString
    ''' <summary>
    ''' One list holds both waiting and encashed payment orders. ChoosePayments reads each row's Tag
    ''' back as its GPaymentOrder.
    ''' </summary>
    Private ReadOnly lvwPayments As ListView = NewList(True, "Payment order", 110, "State", 80, "Client", 200, "Payment type", 100, "Amount", 100, "Date", 90)

    Private ReadOnly Property GGC As GGGCLient
        Get
            Return GGWGClient.GGC
        End Get
    End Property

    ''' <summary>
    ''' AllowOrder enables the two action buttons, and Close is always enabled.
    ''' </summary>
    Public Sub New(ByVal CompanyCode As GBString, ByVal AllowOrder As Boolean)
        m_CompanyCode = New GBString(GGWGClient.TextOf(CompanyCode))
        ClientSize = New Size(760, 440)
        StartPosition = FormStartPosition.CenterScreen
        MinimizeBox = False
        ShowInTaskbar = False

        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
        ' Both action buttons share ChoosePayments. They differ only in work table, target list,
        ' message and question. The target list is read through GGC when the button is clicked.
        Dim cmdEncash As Button = NewButton("Encash", Sub() ChoosePayments(EPaymentOrderWorkTable.EPOWPaymentOrder, GGC.EncashPaymentOrderList, "Tick the waiting payment orders to encash.", "Encash"))
        Dim cmdCancelPayments As Button = NewButton("Cancel encashment", Sub() ChoosePayments(EPaymentOrderWorkTable.EPOWHistoPayment, GGC.CancelPaymentOrderList, "Tick the encashed payment orders to cancel.", "Cancel the encashment of"))
        ' Close and Esc answer Cancel. Only ChoosePayments answers OK.
        Dim cmdClose As Button = NewButton("Close", Sub() DialogResult = DialogResult.Cancel)
        cmdEncash.Enabled = AllowOrder
        cmdCancelPayments.Enabled = AllowOrder
        buttons.Controls.AddRange({cmdEncash, cmdCancelPayments, cmdClose})
        CancelButton = cmdClose

        Controls.Add(lvwPayments)
        Controls.Add(buttons)
        ' Waiting payment orders are loaded first, so they come first. If one load fails, its
        ' error is shown and the other load still runs.
        LoadPayments(EPaymentOrderWorkTable.EPOWPaymentOrder, "Waiting")
        LoadPayments(EPaymentOrderWorkTable.EPOWHistoPayment, "Encashed")
    End Sub

    Private Sub LoadPayments(ByVal WorkTable As EPaymentOrderWorkTable, ByVal State As String)
        Dim payments As GCollectionGPaymentOrder = GGC.FindPaymentOrders(m_CompanyCode, WorkTable)
        ' Nothing from FindPaymentOrders is a failure reported through GGC.Error, while an empty
        ' collection adds no rows.
        If payments Is Nothing Then
            GUI.GErrorMessage.Display(GGC.Error, False, Text)
            Return
        End If
        For Each payment As GPaymentOrder In payments
            lvwPayments.Items.Add(NewRow(payment, payment.Code.Value, State, ClientText(payment.CompanyCode, payment.Client_Code), payment.PaymentTypeCode.Value, AmountText(payment.Amount.Value), DayText(payment.PaymentDate)))
        Next
    End Sub

    ''' <summary>Hands the payment orders ticked in a work table to a list, once confirmed.</summary>
    Private Sub ChoosePayments(ByVal WorkTable As EPaymentOrderWorkTable, ByVal List As GCollectionGPaymentOrder, ByVal NoneMessage As String, ByVal Question As String)
        ' Ticked rows of the other state are dropped by WorkTable. For example, one ticked waiting
        ' order and two ticked encashed ones give one payment order to Encash.
        Dim payments As List(Of GPaymentOrder) = lvwPayments.CheckedItems.Cast(Of ListViewItem)().Select(Function(row) CType(row.Tag, GPaymentOrder)).Where(Function(payment) payment.WorkTable = WorkTable).ToList()
        If payments.Count = 0 Then
            MsgBox(NoneMessage, MsgBoxStyle.Exclamation, Text)
            Return
        End If
        ' Question is the verb part of the sentence, for example "Encash 2 payment order(s)?". Any
        ' answer other than Yes leaves the form open and List untouched.
        If MsgBox(Question & " " & payments.Count & " payment order(s)?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Text) <> MsgBoxResult.Yes Then Return
        For Each payment As GPaymentOrder In payments
            List.Add(payment, payment.Code.Value)
        Next
        ' OK is answered only after the list has been filled.
        DialogResult = DialogResult.OK
    End Sub
End Class
