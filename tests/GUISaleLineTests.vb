' Checks that lines of a sale can be taken back: a line deleted before payment, and a paid line
' cancelled from the transaction that follows. The tests use the sale screen helpers of the
' GUISaleTests class. They check the session's SOperation rows for the quantity, the internal
' number and the transaction of each line.
Imports GUISale

''' <summary>Lines of the sale taken back: deleted, and cancelled from the next transaction.</summary>
Partial Public Class GUISaleTests

    <Fact>
    Public Sub ALineDeletedTakesOnlyItselfAndTheNextLineSoldFollowsTheLast()
        OnTheSaleScreen(Sub(sale)
                            ' The quantity is typed before the ticket code, because Sell adds the
                            ' line at the quantity then shown.
                            Dim sellDays As Action(Of String) = Sub(quantity)
                                                                    sale.mskQuantity.Text = quantity
                                                                    Sell(sale, "DAY")
                                                                End Sub
                            ' Day passes for one and two; the first is deleted before a third for three is sold.
                            sellDays("1")
                            sellDays("2")
                            ' Row 1 is the first line under the transaction's header, the pass for
                            ' one.
                            ChooseRow(sale, 1)
                            sale.cmdDelete.PerformClick()
                            sellDays("3")
                        End Sub)
        ' The line for two stands at InternalRef 2 and the line for three at 3. Only the chosen
        ' line goes, and the new line takes the number after the last one left.
        Assert.Equal("2 2|3 3", m_Root.Scalar(m_Session, "SELECT group_concat(CAST(InternalRef AS INTEGER) || ' ' || Quantity, '|') FROM SOperation WHERE TicketCode = 'DAY'"))
    End Sub

    <Fact>
    Public Sub ALineOfThePaidTransactionIsCancelledBeforeAnythingIsSold()
        Dim toPay As String = ""
        OnTheSaleScreen(Sub(sale)
                            SellAndPay(sale, "DAY")
                            ' The paid transaction must be printed before its line can be
                            ' cancelled.
                            PrintTheQueue(sale)
                            ChooseRow(sale, 1)
                            ' Row 1 is the day pass of the paid transaction, now an earlier one.
                            sale.TapeProcess("Cancel")
                            toPay = sale.lblTotalAmount.Text
                        End Sub)
        ' OperationType 8 marks a cancel line: one for DAY, at 45.0, in transaction 2, the one
        ' opened after the payment.
        Assert.Equal("2 DAY 45.0", m_Root.Scalar(m_Session, "SELECT group_concat(TransactionCode || ' ' || TicketCode || ' ' || Amount, '|') FROM SOperation WHERE OperationType = 8"))
        ' The cancelled pass is refunded, so the total shown carries the 45.00.
        Assert.Contains("45.00", toPay)
    End Sub
End Class
