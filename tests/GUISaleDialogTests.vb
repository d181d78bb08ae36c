Imports GUISale

''' <summary>The link tickets printed apart, the dialogs and the search window of the sale screen.</summary>
Partial Public Class GUISaleTests

    <Fact>
    Public Sub AMandatoryLinkTicketPrintedApartIsPrintedAfterItsMainTicket()
        ' DAY goes with the insurance INS (mandatory, 3.00), printable and printed apart on TKT.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, TaxCode, PriceMode, Printable, Support_CompanyCode, Support_Code) VALUES ('1', 'INS', 1, 1, 'Insurance', 'T1', 0, 1, '1', 'TKT');" &
            "INSERT INTO TicketSupport VALUES ('1', 'INS', 1, '', 0, '1', 'TKT');" &
            "INSERT INTO TicketPrintingFormat VALUES ('1', 'INS', 1, '', '', 0, 0, '1', 'DAYPASS');" &
            "INSERT INTO Price VALUES ('1', 'PUB', '1', 'INS', 1, 0, '1', 0, 'SEASON', 'ALL', '1', 'EUR', 3, NULL);" &
            "INSERT INTO LinkTicket VALUES ('1', 'DAY', 1, 'PUB', 1, '1', 'INS', 1, 0, 0, 1, 1, 0)")
        OnTheSaleScreen(Sub(sale)
                            SellAndPay(sale, "DAY")
                            PrintTheQueue(sale)
                        End Sub)
        Assert.Equal("DAY 1 1|INS 1 2", CStr(m_Root.Scalar(m_Session, "SELECT group_concat(TicketCode || ' ' || NumberOfPrinted || ' ' || NumFirstTicket, '|') FROM SOperation WHERE TicketCode <> ''")))
    End Sub
End Class
