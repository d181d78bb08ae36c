''' <summary>
''' Drives an automatic payment terminal in sale mode. Init keeps a driver only when the mode is
''' sale, a terminal is found and marked automatic, and driver creation and driver init both
''' succeed; otherwise it returns False. Debit returns True without touching the terminal until Init
''' has succeeded, and also for any operation that is not a recharge.
''' </summary>
Friend Class GSMPT
    Private PTDriver As GDevice.GPTDriver

    Public Function Init() As Boolean
        Dim PT As GDevice.GPT

        If GGlobal.UI.CurrentMode <> GDeclaration.EUISaleMode.EUISMSale Then
            Exit Function
        End If

        PT = GDevice.GPT.FindPT

        If PT Is Nothing Then
            Exit Function
        End If

        If PT.Automatic = False Then
            Exit Function
        End If

        PTDriver = GDriverFactory.GPTFactory.CreatePTDriver(PT)

        'Error
        If PTDriver Is Nothing Then
            Exit Function
        End If

        ' A failed driver init shows the global error and drops the driver, so later debits skip
        ' the terminal.
        If Not PTDriver.Init Then
            GUI.GErrorMessage.Display(GBasicGBGlobal_definst.GB.Error, True, "", "", Nothing)
            PTDriver = Nothing
            Exit Function
        End If

        Init = True
    End Function

    Public Function Debit(ByVal SOperation As GSale.GSOperation, ByVal CashDeskCode As GBasic.GBString) As Boolean
        Debit = True
        If PTDriver Is Nothing Then Exit Function
        If SOperation.OperationType <> GSale.GDeclaration.EOperation.SRecharge Then Exit Function

        ' The sale timer is paused and a wait cursor shown while the terminal handles the debit.
        frmSale.DefInstance.tmrSale.Enabled = False
        frmSale.DefInstance.Cursor = Windows.Forms.Cursors.WaitCursor
        Debit = PTDriver.Debit(SOperation.CurrencyAmount.Value, SOperation.CurrencyCode.Value, CashDeskCode.Value, SOperation.PaymentTypeCode.Value)
        frmSale.DefInstance.Cursor = Windows.Forms.Cursors.Default
        frmSale.DefInstance.tmrSale.Enabled = True

    End Function
End Class
