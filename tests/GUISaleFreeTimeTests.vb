' Sets up free-time cards for the sale till and checks what their view sells or shows.
' FreeTimeCard writes the gates, the contract FT, its priced tickets and a card line into the
' printer's CARD.TXT. The card is read back when the steps send ViewTicket, and the view that
' opens is answered by Pressing, NotingTheView or another action. Each test then reads the sold
' lines through the FreeTimeLines query. The rights passed to FreeTimeCard decide which buttons of
' the view are enabled.
Imports GUISale

''' <summary>The free-time card view of the sale till: a free-time permission on the chip of a card that the gates' company issued.</summary>
Partial Public Class GUISaleTests
    ''' <summary>
    ''' The gates of Gates(), with the rights given, and the free-time cards of company 1 (component GFreeTime), whose
    ''' contract FT comes with the day pass DAY: add-on for a day FTD (30.00), a half day FTH (20.00) or a night FTN
    ''' (10.00), insurance INS (2.00 a day), guarantee GAR (5.00), credit ADD, repayment REP. The chip holds the
    ''' free-time permission of issuer 1, valid a month with 12.50 of credit and 3 insurance days, but for the fields given.
    ''' </summary>
    Private Sub FreeTimeCard(ByVal fields As String, ByVal ParamArray rights() As String)
        ' The rights for the free-time special operations and client management are always
        ' granted; the extra rights come after them.
        Gates({"SSFreeTimeSpecialOp", "SCRMClientManagement"}.Concat(rights).ToArray())
        ' Card type 4 is served by the free-time component; a test can delete this row to show
        ' what happens without it.
        m_Root.Execute("DB/GCard.MDB", "INSERT INTO CardComponent VALUES (4, 'GFreeTime.GGFreeTime')")
        ' The model links company 1's contract FT with the code-and-usage of each of its tickets,
        ' ending with the price group PUB.
        m_Root.Execute("DB/GFreeTime.MDB", "INSERT INTO FreeTimeManagementModel VALUES ('1', 'FT', 'Free time', 'DAY1', 'FTD1', 'FTH1', 'FTN1', 'INS1', 'GAR1', 'ADD1', 'REP1', 'PUB')")
        ' ADD and REP are priced 0: their line price comes from the card's credit rather than from
        ' the price table.
        For Each t As String() In {({"FTD", "30"}), ({"FTH", "20"}), ({"FTN", "10"}), ({"INS", "2"}), ({"GAR", "5"}), ({"ADD", "0"}), ({"REP", "0"})}
            ' Each ticket is made non-printable (last column 0), so selling it queues nothing to
            ' print.
            m_Root.Execute("DB/GData.MDB", "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, TaxCode, PriceMode, Printable) VALUES ('1', '" & t(0) & "', 1, 1, '" & t(0) & "', 'T1', 0, 0);" &
                "INSERT INTO Price VALUES ('1', 'PUB', '1', '" & t(0) & "', 1, 0, '1', 0, 'SEASON', 'ALL', '1', 'EUR', " & t(1) & ", NULL)")
        Next
        ' Account1=125 is the 12.50 of credit and Account2=3 the three insurance days; the fields
        ' given follow on the same line and take the place of those defaults.
        File.AppendAllLines(m_Root.Combine("DEVICE", "PRINTER1", "IN", "CARD.TXT"), {"FreeTime=IssuerControlId=1;TicketCompanyCode=1;TicketCode=DAY;TicketUsage=1;Account1=125;Account2=3;EndValidityDate=" &
            Date.Today.AddMonths(1).ToString("yyyy-MM-dd") & ";" & fields})
    End Sub

    ''' <summary>The free-time view, answered by its button whose caption starts with the text (closed when that is disabled).</summary>
    Private Shared Function Pressing(ByVal button As String) As Action(Of Form)
        ' The view is a modal form; this answer chooses one of its buttons.
        Return Sub(view)
                   ' The first button whose caption starts with the text; a caption keeps its &
                   ' for the access key, so callers pass it, e.g. "&Day".
                   Dim chosen As Button = AllControls(view).OfType(Of Button)().First(Function(b) b.Text.StartsWith(button))
                   ' A disabled button can't be clicked, so the view is closed instead and the
                   ' modal call can return.
                   If chosen.Enabled Then chosen.PerformClick() Else view.Close()
               End Sub
    End Function

    ''' <summary>
    ''' One string for all the sold lines: ticket code, quantity and unit price of each, joined by
    ''' "|".
    ''' </summary>
    Private Const FreeTimeLines As String = "SELECT group_concat(TicketCode || ' ' || Quantity || ' ' || TicketPrice, '|') FROM SOperation WHERE TicketCode <> ''"

    <Fact>
    Public Sub ADayAddOnSellsTheCreditTheFreeTimeCardLacksForADay()
        FreeTimeCard("", "SSFreeTimeAddOn")
        ' ViewTicket reads the card from CARD.TXT and opens the free-time view.
        OnTheSaleScreen(Sub(sale) sale.TapeProcess("ViewTicket"), Pressing("&Day"))
        ' The day costs 30.00 and the card holds 12.50, so 30.00 - 12.50 = 17.50 of credit is
        ' sold.
        Assert.Equal("ADD 1 17.5", m_Root.Scalar(m_Session, FreeTimeLines))
    End Sub

    <Fact>
    Public Sub AFreeTimeCardWithoutItsCardComponentSaysSoAndSellsNothing()
        FreeTimeCard("", "SSFreeTimeAddOn")
        ' Without the component for card type 4, the card can't be read as a free-time card.
        m_Root.Execute("DB/GCard.MDB", "DELETE FROM CardComponent WHERE CardType = 4")
        Dim messages As New List(Of String)
        ' Every window that opens is noted as a message box and closed.
        OnTheSaleScreen(Sub(sale) sale.TapeProcess("ViewTicket"), Noting(messages))
        ' One message and nothing sold: the view never opens.
        Assert.Single(messages)
        Assert.Equal(0L, m_Root.Scalar(m_Session, "SELECT COUNT(*) FROM SOperation WHERE TicketCode <> ''"))
    End Sub

    <Fact>
    Public Sub AHalfDayAddOnOfAFreeTimeCardWhoseInsuranceIsLostSellsTheInsuranceAgainWithIt()
        ' Account2=0 stands in for the three insurance days, so the insurance is lost.
        FreeTimeCard("VIP=1;Account2=0", "SSFreeTimeAddOn")
        OnTheSaleScreen(Sub(sale) sale.TapeProcess("ViewTicket"), Pressing("&Half day"))
        ' The half day is 20.00 - 12.50 = 7.50, and the lost insurance is sold again at 2.00.
        Assert.Equal("ADD 1 7.5|INS 1 2.0", m_Root.Scalar(m_Session, FreeTimeLines))
    End Sub

    <Fact>
    Public Sub ANightAddOnOfAFreeTimeCardWhoseCreditCoversTheNightSellsOnlyTheLostInsurance()
        FreeTimeCard("VIP=1;Account2=0", "SSFreeTimeAddOn")
        OnTheSaleScreen(Sub(sale) sale.TapeProcess("ViewTicket"), Pressing("&Night"))
        ' The night, 10.00, is below the 12.50 of credit, so only the insurance is sold again.
        Assert.Equal("INS 1 2.0", m_Root.Scalar(m_Session, FreeTimeLines))
    End Sub

    <Fact>
    Public Sub AFreeTimeRepaymentGivesBackTheCreditAndTheInsuranceDaysLeft()
        FreeTimeCard("", "SSFreeTimeRepayment")
        OnTheSaleScreen(Sub(sale) sale.TapeProcess("ViewTicket"), Pressing("&Repayment"))
        ' The whole credit of 12.50 goes back, and the three insurance days at 2.00 each are
        ' returned as a quantity of 3 at -2.0.
        Assert.Equal("REP 1 -12.5|INS 3 -2.0", m_Root.Scalar(m_Session, FreeTimeLines))
    End Sub

    <Fact>
    Public Sub AFreeTimeTransferTurnsTheInsuranceDaysLeftIntoCredit()
        ' No extra right: the transfer button is expected to be enabled without one.
        FreeTimeCard("")
        OnTheSaleScreen(Sub(sale) sale.TapeProcess("ViewTicket"), Pressing("&Transfer"))
        ' The three insurance days returned, 3 x 2.00 = 6.00, come back as credit.
        Assert.Equal("ADD 1 6.0|INS 3 -2.0", m_Root.Scalar(m_Session, FreeTimeLines))
    End Sub

    <Fact>
    Public Sub TheGuaranteeOfAFreeTimeCardWithNothingLeftIsGivenBackByACashierWhoMayUpdateClients()
        ' A card with neither credit nor insurance days, and a cashier who may update the clients.
        FreeTimeCard("Account1=0;Account2=0", "SSFreeTimeRepayment", "SCRMCMUpdate")
        OnTheSaleScreen(Sub(sale)
                            ' Set after the till has started, as the start reads its settings and
                            ' would otherwise override this flag.
                            GGlobal.SConfig.AllowUpdateClient = True
                            sale.TapeProcess("ViewTicket")
                        End Sub, Pressing("&Guarantee"))
        ' The 5.00 guarantee is given back as one negative line.
        Assert.Equal("GAR 1 -5.0", m_Root.Scalar(m_Session, FreeTimeLines))
    End Sub

    <Fact>
    Public Sub TheConsumptionOfTheFreeTimeCardListsItsPassagesThenTheCardIsShownAgain()
        FreeTimeCard("")
        ' One passage at 'Gate 3' recorded for the card's chip.
        m_Root.Execute("DB/GSDControl.MDB", "INSERT INTO Passage VALUES ('1', 'A1', '2024-01-01 09:00:00', 'Gate 3', 'CHIP1')")
        Dim gates As String = Nothing
        ' Three answers are taken: the button of the view, the list of passages, and the close of
        ' the view shown again.
        Assert.Equal(3, OnTheSaleScreen(Sub(sale) sale.TapeProcess("ViewTicket"), Pressing("&Consumption"),
                                        Sub(list)
                                            ' The only grid of the list gives its Gate column,
                                            ' joined by "|"; one passage gives a single value.
                                            gates = String.Join("|", AllControls(list).OfType(Of DataGridView)().Single().Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Gate").Value))
                                            list.Close()
                                        End Sub, CloseBox))
        Assert.Equal("Gate 3", gates)
    End Sub

    <Fact>
    Public Sub ANewReadReadsTheFreeTimeCardAgain()
        FreeTimeCard("")
        ' Two of the three answers are taken: the button and the close of the view read again. The
        ' last CloseBox is left unused, so no further window opened.
        Assert.Equal(2, OnTheSaleScreen(Sub(sale) sale.TapeProcess("ViewTicket"), Pressing("New &read"), CloseBox, CloseBox))
    End Sub

    <Fact>
    Public Sub TheClientOfTheFreeTimeCardIsOpenedFromItsView()
        FreeTimeCard("")
        ' A client is added, and the card line below names it through Perso.ClientCode.
        m_Root.Execute("DB/GGCLient.MDB", "INSERT INTO Client (CompanyCode, Code, Name, SurName, Valid, NPAI) VALUES ('1', '010000001', 'Jean', 'Dupont', 1, 0)")
        ' A second line is appended to CARD.TXT after the free-time line that FreeTimeCard wrote.
        File.AppendAllLines(m_Root.Combine("DEVICE", "PRINTER1", "IN", "CARD.TXT"), {"Perso.ClientCode=010000001"})
        Dim titles As New List(Of String)
        ' Each window is noted by its title and closed, so the same action serves both windows.
        Dim noting As Action(Of Form) = Sub(form)
                                            titles.Add(form.Text)
                                            form.Close()
                                        End Sub
        ' The client window opens on top of the view, so it is answered first and the view second.
        OnTheSaleScreen(Sub(sale) sale.TapeProcess("ViewTicket"), Pressing("C&lient"), noting, noting)
        ' The client window, then the view it came from, which shows company and card in its
        ' title.
        Assert.Equal({"Client - 1", "Free time 1-A17"}, titles)
    End Sub

    ''' <summary>The free-time view, noting its message and whether a day add-on is offered, then closed.</summary>
    Private Shared Function NotingTheView(ByVal shown As List(Of String)) As Action(Of Form)
        Return Sub(view)
                   ' The last Label of the view holds its message, and its first Button is the day
                   ' add-on, whose Enabled state is noted as True or False.
                   shown.Add(AllControls(view).OfType(Of Label)().Last().Text & " " & AllControls(view).OfType(Of Button)().First().Enabled)
                   view.Close()
               End Sub
    End Function

    <Fact>
    Public Sub AnExpiredFreeTimeCardSaysSoAndOffersNoAddOn()
        ' The end of validity is set to yesterday, so the card has expired.
        FreeTimeCard("EndValidityDate=" & Date.Today.AddDays(-1).ToString("yyyy-MM-dd"), "SSFreeTimeAddOn")
        Dim shown As New List(Of String)
        OnTheSaleScreen(Sub(sale) sale.TapeProcess("ViewTicket"), NotingTheView(shown))
        ' The expiry message is shown, and the add-on button is disabled.
        Assert.Equal({GGlobal.MMessage.FindMessage(GData.GDeclaration.EMessages.EMMoreInfo, GData.GDeclaration.EMoreInfoMessages.EMICardExpired) & " False"}, shown)
    End Sub

    <Fact>
    Public Sub AFreeTimeCardWhoseSkiPassHasNoContractSaysSoAndOffersNoAddOn()
        ' WEK has no free-time contract, unlike DAY.
        FreeTimeCard("TicketCode=WEK", "SSFreeTimeAddOn")
        Dim shown As New List(Of String)
        OnTheSaleScreen(Sub(sale) sale.TapeProcess("ViewTicket"), NotingTheView(shown))
        ' The message says the ski pass was not found, and no add-on is offered.
        Assert.Equal({GGlobal.MMessage.FindMessage(GData.GDeclaration.EMessages.EMMoreInfo, GData.GDeclaration.EMoreInfoMessages.EMISkiPassNotFound) & " False"}, shown)
    End Sub
End Class
