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

    <Fact>
    Public Sub TheDialogOfTheDetailsIsDisposedOnceClosed()
        ' Left to Mono's finalizer, a dialog that had an owner ends the till.
        Dim detail As Form = Nothing
        OnTheSaleScreen(Sub(sale)
                            Sell(sale, "DAY")
                            ChooseRow(sale, 1)
                            sale.TapeProcess("Detail")
                        End Sub, Sub(form)
                                     detail = form
                                     form.Close()
                                 End Sub)
        Assert.True(detail.IsDisposed)
    End Sub

    ''' <summary>The medium of the photo chosen in its window: A the automat, C the camera.</summary>
    Friend Shared Function ChoosingTheMedium(ByVal medium As String) As Action(Of Form)
        Return Sub(form)
                   Dim choice As frmPhSupport = DirectCast(form, frmPhSupport)
                   choice.lstPhSupport.SelectedIndex = If(medium = "A", 0, 1)
                   choice.cmdOK.PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub ThePhotoIsTakenOnTheMediumChosenAndTheAutomatTakesItsOwn()
        APhotoToTake()
        OnTheSaleScreen(Sub(sale)
                            Sell(sale, "DAY")
                            Sell(sale, "DAY")
                        End Sub, ChoosingTheMedium("A"), ChoosingTheMedium("C"), TakingThePhoto)
        ' Both lines are sold; only the second one keeps a photo at the till.
        Assert.Equal(2L, m_Root.Scalar(m_Session, "SELECT COUNT(*) FROM SOperation WHERE TicketCode = 'DAY'"))
        Assert.Equal("3", m_Root.Scalar(m_Session, "SELECT group_concat(CAST(SOperation_InternalRef AS INTEGER)) FROM SSaleMoreInfo WHERE Code = 'PHO'"))
    End Sub

    <Fact>
    Public Sub TheSearchByTransactionOpensWithNothingToSearch()
        Dim searchOn As Boolean = True
        OnTheSaleScreen(Sub(sale)
                            sale.mnuSearchTransaction_Click(Nothing, Nothing)
                            searchOn = Opened(Of frmSearchTransaction)().cmdSearch.Enabled
                        End Sub)
        Assert.False(searchOn)
    End Sub
End Class
