' Checks the label that the sale grid gives a cancel line, and what the till's paper and history
' reports write to the REPORT folder. The cancel line is made through the frmCancel window. The
' report test adds a numbered paper and a supply of it, then opens three report menus. It matches
' each report's text against a regular expression.
Imports GUISale

''' <summary>The labels of the sale grid and the sub-reports of the till's reports.</summary>
Partial Public Class GUISaleTests
    <Fact>
    Public Sub ACancelLineIsLabelledCancelOnTheSaleGrid()
        Dim label As String = Nothing
        OnTheSaleScreen(Sub(sale)
                            ' With the ticket code field active and no line chosen, Cancel
                            ' switches the screen to the cancel operation type rather than
                            ' cancelling a line.
                            sale.ActiveControl = sale.txtTicketCode
                            sale.TapeProcess("Cancel")
                            ' Selling DAY then opens frmCancel, answered below with the ticket
                            ' number, desk and user of the original sale.
                            Sell(sale, "DAY")
                            ' Column 4 of the current row holds the line's label; a cancel line's
                            ' label is preceded by a line break.
                            label = sale.TDBGridSale.Columns(4).Text
                        End Sub, Sub(form)
                                     Dim cancel As frmCancel = DirectCast(form, frmCancel)
                                     cancel.txtNumFirstTicket.Text = "7"
                                     cancel.mskCashDesk.Text = "C1"
                                     cancel.mskUser.Text = "AA"
                                     cancel.cmdOK.PerformClick()
                                 End Sub)
        Assert.Equal(vbCrLf & "Cancel", label)
    End Sub

    <Fact>
    Public Sub ThePaperReportsAndTheHistoryBookWriteTheRowsOfTheirSubReports()
        ' The paper PAP is attached to the ticket support TKT, so the printed tickets use it.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO Paper VALUES ('1', 'PAP', 'Ticket paper', 1, 1);" &
            "UPDATE PrintSupport SET Paper_CompanyCode = '1', Paper_Code = 'PAP' WHERE Support_Code = 'TKT'")
        OnTheSaleScreen(Sub(sale)
                            SellAndPay(sale, "DAY")
                            PrintTheQueue(sale)
                            ' One supply row, numbers 100 to 100, is added for each cash state. It
                            ' goes into the station's local database, which the paper reports
                            ' read.
                            m_Root.Execute(m_Root.Combine("LocalDB", "S1", "GUISale.MDB"), "INSERT INTO SPaperOperation SELECT CompanyCode, 'PAP', '1', 1, 100, 100, InternalRef FROM SCashStateControl")
                            sale.mnuReportHistoryBook_Click(Nothing, Nothing)
                            sale.mnuReportStockPrinted_Click(Nothing, Nothing)
                            ' Only the history book opens a window, answered by showing it; the
                            ' two paper reports are written straight out.
                            sale.mnuReportStockSendCashDesk_Click(Nothing, Nothing)
                        End Sub, Sub(form) DirectCast(form, frmHistoryBook).cmdShow.PerformClick())
        ' The single report file whose name starts with the report's name; Single fails if there
        ' are none or several.
        Dim report As Func(Of String, String) = Function(name) File.ReadAllText(Directory.GetFiles(m_Root.Combine("REPORT"), name & "*").Single())
        ' The \s+ between parts lets the check pass whatever the line breaks and padding; \d only
        ' checks that a send date is present.
        Assert.Matches("\[PAPERLABEL]\s+PaperCode +Label\s+PAP +Ticket paper\s+\[SENDDATE]\s+PaperCode +StartNum +SendDate\s+PAP +1 +\d", report("SStockSendOnDesk"))
        ' (F.*\s+)* skips any field lines beginning with F that come before the column header.
        Assert.Matches("\[PRINTEDQUANTITY]\s+(F.*\s+)*PaperCode +PrintedQuantity\s+PAP +1\s+\[PAPERLABEL]\s+PaperCode +Label\s+PAP +Ticket paper", report("SStockPrintedOnDesk"))
        ' Each section header is followed by its column names; for MOREINFO, the day pass's CTNUM
        ' row must be written.
        Assert.Matches("\[CUSTOMER]\s+ContractCustomerCode.*\s+\[MOREINFO]\s+TicketCode.*\s+DAY +1 +CTNUM.*\s+\[PAYMENTMI]\s+PaymentTypeCode.*\s+\[ERRORS]\s+(F.*\s+)*ErrorDate", report("SHistoryBook"))
    End Sub
End Class
