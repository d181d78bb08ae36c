Imports GUISale

''' <summary>Lines of the sale taken back: deleted, and cancelled from the next transaction.</summary>
Partial Public Class GUISaleTests

    <Fact>
    Public Sub ALineDeletedTakesOnlyItselfAndTheNextLineSoldFollowsTheLast()
        OnTheSaleScreen(Sub(sale)
                            ' Day passes for one, two and three; the first is deleted before the third is sold.
                            For Each quantity As String In {"1", "2", "3"}
                                If quantity = "3" Then
                                    ChooseRow(sale, 1)
                                    sale.cmdDelete.PerformClick()
                                End If
                                sale.ActiveControl = sale.txtTicketCode
                                sale.txtTicketCode.Text = "DAY"
                                sale.mskQuantity.Text = quantity
                                sale.cmdAdd.PerformClick()
                            Next
                        End Sub)
        Assert.Equal("2 2|3 3", m_Root.Scalar(m_Session, "SELECT group_concat(CAST(InternalRef AS INTEGER) || ' ' || Quantity, '|') FROM SOperation WHERE TicketCode = 'DAY'"))
    End Sub

    <Fact>
    Public Sub ALineOfThePaidTransactionIsCancelledBeforeAnythingIsSold()
        Dim toPay As String = ""
        OnTheSaleScreen(Sub(sale)
                            SellAndPay(sale, "DAY")
                            PrintTheQueue(sale)
                            ChooseRow(sale, 1)
                            sale.TapeProcess("Cancel")
                            toPay = sale.lblTotalAmount.Text
                        End Sub)
        Assert.Equal("2 DAY 45.0", m_Root.Scalar(m_Session, "SELECT group_concat(TransactionCode || ' ' || TicketCode || ' ' || Amount, '|') FROM SOperation WHERE OperationType = 8"))
        Assert.Contains("45.00", toPay)
    End Sub
End Class
