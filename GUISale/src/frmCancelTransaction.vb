' Cancels the sale transaction named by TransactionCode. On load, the dialog centres itself, shows
' the subtract-sale option only in adjustment mode and fills its captions from message group 57.
' On OK, it checks that the transaction's first operation is still within the allowed cancel date.
' It then cancels with the two checkbox choices and reloads sale-form, client and order state from
' GGlobal.SOperation before closing.
Option Strict Off
Option Explicit On
Friend Class frmCancelTransaction
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caller must set this before OK is pressed, because it is the key both for the date check
    ''' and for the cancellation itself.
    ''' </summary>
    Public TransactionCode As Integer


    Private myForm As New GUI.GForm

    ''' <summary>
    ''' Each value is a message index within group 57 passed to MMessage.FindMessage, so the numbers
    ''' must match those indexes and are not consecutive.
    ''' </summary>
    Private Enum ECancelTransaction
        ETitle = 0
        ElblConfirm = 1
        EchkCancelPayment = 2
        EmsgCTimeTitle = 5
        EmsgCTime = 6
        EChckSubstractSale = 7
    End Enum



    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    Private Sub LoadMessage()
        Me.Text = MMessage.FindMessage(57, ECancelTransaction.ETitle)
        Me.lblConfirm.Text = MMessage.FindMessage(57, ECancelTransaction.ElblConfirm)
        Me.chkCancelPayment.Text = MMessage.FindMessage(57, ECancelTransaction.EchkCancelPayment)
        Me.ChckSubstractSale.Text = MMessage.FindMessage(57, ECancelTransaction.EChckSubstractSale)
        Me.cmdOk.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EDgMOK)
        Me.cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EDgMCancel)
    End Sub

    Private Sub frmCancelTransaction_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        myForm.Frm = Me
        myForm.CenterScreen()

        ' The subtract-sale choice is offered only when the sale UI is in adjustment mode.
        If UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj Then
            ChckSubstractSale.Visible = True
        Else
            ChckSubstractSale.Visible = False
        End If


        LoadMessage()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim SOp As New GSale.GSOperation
        Dim result As Boolean
        Dim increServicesCount As Boolean
        Dim ok As Boolean

        ' Disabling the form blocks further clicks while the cancellation runs.
        Me.Enabled = False

        ' When no operation is found, ok is False and the Else branch sets it back to True, so the
        ' date check applies only when an operation exists.
        ok = GSaleGSLGlobal_definst.GSL.SCashState.FindFirstSOperationFromTransaction(TransactionCode, True, SOp)


        'HERITAGE 28.03.12
        If (ok) Then
            ' If the date is refused, the message is shown and nothing is cancelled; the form
            ' still reaches the close at the end.
            ok = MGUISale.CancelDateOK(SOp.OperationDate.Value)
            
            If (Not ok) Then
                MsgBox(MMessage.FindMessage(57, ECancelTransaction.EmsgCTime), MsgBoxStyle.OkOnly, MMessage.FindMessage(57, ECancelTransaction.EmsgCTimeTitle))
            End If
        Else
            ok = True
        End If


        If ok Then

            ' Any state other than Unchecked, including Indeterminate, gives True.
            If ChckSubstractSale.CheckState = CheckState.Unchecked Then
                increServicesCount = False
            Else
                increServicesCount = True
            End If
            ' The result gates only the sale-form update and the database cleanup below; the start
            ' date, contract, client and order refresh run either way.
            result = MGUISale.CancelTransaction(TransactionCode, chkCancelPayment.CheckState = CheckState.Checked, increServicesCount)

            With GGlobal.SOperation
                ' CDate throws if the masked text is not a valid date.
                .StartValidityDate.Value = CDate(frmSale.DefInstance.mskStartValidityDate.Text)
            End With

            'WOF45571
            'When a transaction is annulled there is no update on the contracts table
            'so add the code in order to change the contractCustomer.
            If GGlobal.SOperation.ContractCustomerCode.Value <> "" Then
                Dim vouch As String
                ' The voucher is saved first so it can be written back into mskVoucher after the
                ' contract customer update.
                vouch = GGlobal.SOperation.Voucher.Value
                frmSale.DefInstance.UpdateContractCustomerCode(GGlobal.SOperation.ContractCustomerCode.Value, True)

                If vouch <> "" Then
                    frmSale.DefInstance.mskVoucher.Text = vouch
                End If
            End If

            'GSOperation : not updated (see CancelTransaction)
            'ClientCode
            If GGlobal.SOperation.ClientCode.Value <> "" Then
                ' A fresh client is filled by FindClient and set to Nothing when not found, so no
                ' stale client remains.
                GGCLientGGCGlobal_definst.GGC.Client = New GGCLient.GClient
                If Not GGCLientGGCGlobal_definst.GGC.FindClient(GGlobal.SOperation.ClientCompanyCode, GGlobal.SOperation.ClientCode, GGCLientGGCGlobal_definst.GGC.Client) Then
                    GGCLientGGCGlobal_definst.GGC.Client = Nothing
                End If
            End If
            'OrderCode
            If GGlobal.SOperation.OrderCode.Value <> "" Then
                ' The order is handled like the client: it is reset to Nothing when Find fails.
                GGCLientGGCGlobal_definst.GGC.Order = New GGCLient.GOrder
                If Not GGCLientGGCGlobal_definst.GGC.Order.Find(GGCLient.GDeclaration.EOrderWorkTable.EOrder, GGlobal.SOperation.OrderCompanyCode, GGlobal.SOperation.OrderCode) Then
                    GGCLientGGCGlobal_definst.GGC.Order = Nothing
                End If
            End If

            If result Then
                frmSale.DefInstance.UpdateSOperationTransaction(True)

                'WOF 45575
                frmSale.DefInstance.UpdateOperationType(GSale.GDeclaration.EOperation.ECancel, True)

                ' Runs only when the cancellation succeeded, after the sale form has been updated.
                MGUISale.CancelAllTransactionFromDB(TransactionCode)
            End If
        End If
        ' Mono closes no disabled window, so the form is enabled again to be closed.
        Me.Enabled = True
        Me.Close()
    End Sub
End Class
