Imports GUISale

''' <summary>The magnetic (private) card and the ski-time card of the sale screen.</summary>
Partial Public Class GUISaleTests
    ''' <summary>
    ''' The private-card system of company 1, its reader the folder DEVICE/MAGCARD (read through
    ''' the support TKT on this station); the components of the debit (0), credit (1) and ski-time
    ''' (3) cards and their contracts: CRED 10% off DAY up to 6.00, DEB paying on PAY and reloading
    ''' on RELOAD, the ski-time contract TS crediting half of a ticket's unused value on PAY; the
    ''' ski-time ticket B1 (30.00, half of its minutes used). AA may use the cards.
    ''' </summary>
    Private Sub CardReader()
        ' AA gets both card rights. TKT on this station reads through the reader MAGCARD, and PAY
        ' and RELOAD are the tickets the card contracts use.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO CashierRight VALUES ('1', 'AA', 'SSMoneticCard'), ('1', 'AA', 'SSkiTime');" &
            "INSERT INTO ViewSupport VALUES ('STATION1', '1', 'TKT', 0, 'MAGCARD');" &
            "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, PriceMode, Printable) VALUES ('1', 'PAY', 1, 1, 'Card payment', 0, 0), ('1', 'RELOAD', 1, 1, 'Card reload', 0, 0)")
        m_Root.Execute("DB/GGCardSystem.MDB", "INSERT INTO CardSystem VALUES ('1', 1, 'Private card', 1, 'TKT', '', 0, 'MAGCARD')")
        ' Card types 0 and 1 are handled by the component GAction.GGAction, and type 3 by
        ' GTempo.GGTEMPO. The more-info rows store the card's owner, type and number under COWN,
        ' CTYP and CNUM, and the tests find card numbers on sale lines through CNUM.
        m_Root.Execute("DB/GCard.MDB", "INSERT INTO CardComponent VALUES (0, 'GAction.GGAction'), (1, 'GAction.GGAction'), (3, 'GTempo.GGTEMPO');" &
            "INSERT INTO CardMoreInfo VALUES ('1', 'OwnerCompanyCode', 'COWN'), ('1', 'CardType', 'CTYP'), ('1', 'CardNumber', 'CNUM')")
        m_Root.Execute("DB/GAction.MDB", "INSERT INTO ActionManagementModel VALUES ('1', 'CRED', 'Ten percent', -1, 0, 10, 'DAY1', 6, NULL, NULL, ''), ('1', 'DEB', 'Purse', -1, 0, 0, '', 0, 'PAY', 1, 'RELOAD1')")
        m_Root.Execute("DB/GTempo.MDB", "INSERT INTO TempoManagementModel VALUES ('1', 'TS', 'Ski-time', 1, 'PAY', 1, 50, 0);" &
            "INSERT INTO TempoTicket VALUES ('1', 'B1', 30, 240, 120, NULL, NULL, NULL)")
        ' Only the IN folder is made here; the tests read written cards from OUT.
        Directory.CreateDirectory(m_Root.Combine("DEVICE", "MAGCARD", "IN"))
    End Sub

    ''' <summary>A card dropped in the reader: its number, kind and contract, then its data lines.</summary>
    Private Sub InTheReader(ByVal number As String, ByVal cardType As Integer, ByVal contract As String, ByVal ParamArray data() As String)
        ' The first line is the number, then the card type, owner company 1 and the contract. The
        ' data follow as further key=value lines, and ski-time cards pass an empty contract.
        File.WriteAllLines(m_Root.Combine("DEVICE", "MAGCARD", "IN", "CARD.TXT"), {number, "CardType=" & cardType, "OwnerCompanyCode=1", "ContractCode=" & contract}.Concat(data))
    End Sub

    ''' <summary>The lines of a card given back by the reader.</summary>
    Private Function Ejected(ByVal number As String) As String()
        ' ReadAllLines throws when the card was never given back, which fails the test.
        Return File.ReadAllLines(m_Root.Combine("DEVICE", "MAGCARD", "OUT", number & ".TXT"))
    End Function

    ''' <summary>The window of a card shown, answered with an amount to reload ("" for none).</summary>
    Private Shared Function Reloading(ByVal amount As String) As Action(Of Form)
        Return Sub(window)
                   ' An empty amount leaves the box as it is, so the window is only confirmed.
                   If amount <> "" Then AllControls(window).OfType(Of TextBox)().Single().Text = amount
                   window.AcceptButton.PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub TheCardButtonsShowForACashierWithTheCardRightsAndTheMagneticCardOneIsHighlightedWhileACardIsIn()
        CardReader()
        InTheReader("C1", 1, "CRED")
        Dim shown As Boolean
        Dim colour As Drawing.Color
        OnTheSaleScreen(Sub(sale)
                            ' All three must hold: the magnetic-card button is visible and
                            ' enabled, and the ski-time button is visible.
                            shown = sale.cmdMagneticCard.Visible AndAlso sale.cmdMagneticCard.Enabled AndAlso sale.cmdTempoSki.Visible
                            sale.cmdMagneticCard.PerformClick()
                            ' The colour is read after the click, while the card is in the reader.
                            colour = sale.cmdMagneticCard.BackColor
                        End Sub, Reloading(""))
        Assert.True(shown)
        ' The colours are compared by ARGB value, since Color equality also compares how the
        ' colour was made, not only its components.
        Assert.Equal(Drawing.Color.FromArgb(252, 195, 0).ToArgb(), colour.ToArgb())
    End Sub

    <Fact>
    Public Sub ADebitCardReadIsReloadedByASaleLineThatCarriesItsNumberAndTheCardIsWrittenAndGivenBack()
        CardReader()
        InTheReader("D1", 0, "DEB", "Credit=10")
        ' The card window is answered with 20, then a question is answered No.
        OnTheSaleScreen(Sub(sale) sale.cmdMagneticCard.PerformClick(), Reloading("20"), AnswerNo)
        ' The sale line is joined to its CNUM info: RELOAD for 20.0 on card D1.
        Assert.Equal("RELOAD 20.0 D1", m_Root.Scalar(m_Session, "SELECT TicketCode || ' ' || Amount || ' ' || Info FROM SOperation, SSaleMoreInfo WHERE OperationType = 0 AND Code = 'CNUM'"))
        ' The credit written back is 10 + 20 = 30.
        Assert.Contains("Credit=30", Ejected("D1"))
    End Sub

    <Fact>
    Public Sub ACreditCardTakesItsDiscountOffTheLinesUpToItsMostAndTheTransactionPaidWritesItOnTheCard()
        CardReader()
        ' A CRED card with nothing discounted yet.
        InTheReader("C1", 1, "CRED", "Amount=0")
        Dim messages As New List(Of String)
        OnTheSaleScreen(Sub(sale)
                            sale.cmdMagneticCard.PerformClick()
                            Sell(sale, "DAY")
                            SellAndPay(sale, "DAY")
                        End Sub, Reloading(""), Noting(messages))
        ' 4.50 off the first pass; the second gets what is left of the 6.00.
        Assert.Equal({GGlobal.MMessage.FindMessage(51, 5)}, messages)
        ' The first line is 45 − 4.50 = 40.5. Only 6.00 − 4.50 = 1.50 is left for the second, so
        ' it is 45 − 1.50 = 43.5.
        Assert.Equal("40.5 43.5", m_Root.Scalar(m_Session, "SELECT group_concat(Amount, ' ') FROM SOperation WHERE TicketCode = 'DAY'"))
        ' The card is written with the full 6.00 and the two lines. Sorting makes the check
        ' independent of line order.
        Assert.Equal({"Amount=6", "Quantity=2"}, Ejected("C1").Where(Function(line) line.StartsWith("Amount") OrElse line.StartsWith("Quantity")).OrderBy(Function(line) line))
    End Sub

    <Fact>
    Public Sub AMinusTypedAloneInTheQuantityUnderTheMostOfACardWaitsForItsNumber()
        CardReader()
        ' MaxQuantity 5 sets a most for CRED.
        m_Root.Execute("DB/GAction.MDB", "UPDATE ActionManagementModel SET MaxQuantity = 5 WHERE Code = 'CRED'")
        InTheReader("C1", 1, "CRED", "Amount=0")
        Dim typed As String = ""
        OnTheSaleScreen(Sub(sale)
                            sale.cmdMagneticCard.PerformClick()
                            sale.mskQuantity.Text = "-"
                            ' The lone minus stays in the box rather than being cleared.
                            typed = sale.mskQuantity.Text
                        End Sub, Reloading(""))
        Assert.Equal("-", typed)
    End Sub

    <Fact>
    Public Sub ADebitCardPaysTheTransactionByADebitLineAndIsWrittenAndGivenBack()
        CardReader()
        ' A credit of 50 covers the 45.00 pass.
        InTheReader("D1", 0, "DEB", "Credit=50")
        OnTheSaleScreen(Sub(sale)
                            sale.cmdMagneticCard.PerformClick()
                            SellAndPay(sale, "DAY")
                        End Sub, Reloading(""))
        ' The debit line is PAY for -45.0 and carries card number D1.
        Assert.Equal("PAY -45.0 D1", m_Root.Scalar(m_Session, "SELECT TicketCode || ' ' || Amount || ' ' || Info FROM SOperation, SSaleMoreInfo WHERE TicketCode = 'PAY' AND Code = 'CNUM'"))
        ' The card is written with the 45 spent.
        Assert.Contains("Amount=45", Ejected("D1"))
    End Sub

    <Fact>
    Public Sub ALineOverTheCreditOfADebitCardIsRefused()
        CardReader()
        ' A credit of 30 is short of the 45.00 of DAY.
        InTheReader("D1", 0, "DEB", "Credit=30")
        Dim messages As New List(Of String)
        OnTheSaleScreen(Sub(sale)
                            sale.cmdMagneticCard.PerformClick()
                            Sell(sale, "DAY")
                        End Sub, Reloading(""), Noting(messages))
        ' The one message is FindMessage(51, 8), and no DAY line is made.
        Assert.Equal({GGlobal.MMessage.FindMessage(51, 8)}, messages)
        Assert.Equal(0L, m_Root.Scalar(m_Session, "SELECT COUNT(*) FROM SOperation WHERE TicketCode = 'DAY'"))
    End Sub

    ''' <summary>The ski-time credit window, answered with the bar code of a ticket given back.</summary>
    Private Shared Function GivingBack(ByVal barCode As String) As Action(Of Form)
        Return Sub(window)
                   AllControls(window).OfType(Of TextBox)().Single().Text = barCode
                   ' Setting Text raises no key event, so the private handler txtBarCode_KeyDown
                   ' is invoked by reflection with Enter and a sender of Nothing.
                   window.GetType().GetMethod("txtBarCode_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(window, {Nothing, New KeyEventArgs(Keys.Enter)})
                   ' The one button that is not the form's CancelButton confirms; Single fails if
                   ' there are several.
                   AllControls(window).OfType(Of Button)().Single(Function(b) b IsNot window.CancelButton).PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub ASkiTimeCardIsCreditedWithTheUnusedValueOfATicketGivenBackAndTheNextTransactionAsksOnlyItsSales()
        CardReader()
        ' Ski-time card 7, with no contract.
        InTheReader("7", 3, "")
        Dim toPay As String = ""
        OnTheSaleScreen(Sub(sale)
                            sale.cmdTempoSki.PerformClick()
                            Sell(sale, "DAY")
                            Sell(sale, "DAY")
                            toPay = sale.lblTotalAmount.Text
                        End Sub, GivingBack("B1"))
        ' Two DAY at 45.00 give 90.00; the credit is not taken off the total.
        Assert.Contains("90.00", toPay)
        ' Half of the 15.00 left unused on B1.
        Assert.Equal("15.0 7.5", m_Root.Scalar(m_Session, "SELECT TicketPrice || ' ' || Amount FROM SOperation WHERE TicketLabel = 'B1'"))
        ' The card is written with its new credit of 7.5.
        Assert.Contains("Avoir=7.5", Ejected("7"))
        ' B1 is marked credited, to card 7.
        Assert.Equal("7", m_Root.Scalar("DB/GTempo.MDB", "SELECT CardNumber FROM TempoTicket WHERE CreditDate IS NOT NULL"))
    End Sub

    <Fact>
    Public Sub ASkiTimeCardPaysTheTicketOfTheTransactionFromItsCredit()
        CardReader()
        ' A credit of 50 on ski-time card 8.
        InTheReader("8", 3, "", "Avoir=50")
        OnTheSaleScreen(Sub(sale)
                            Sell(sale, "DAY")
                            ' The card is read after the sale, and its question is answered Yes.
                            sale.cmdTempoSki.PerformClick()
                        End Sub, AnswerYes)
        Assert.Equal("PAY -45.0 8", m_Root.Scalar(m_Session, "SELECT TicketCode || ' ' || Amount || ' ' || Info FROM SOperation, SSaleMoreInfo WHERE TicketCode = 'PAY' AND Code = 'CNUM'"))
        ' 50 − 45 = 5 is left on the card.
        Assert.Contains("Avoir=5", Ejected("8"))
    End Sub

    <Fact>
    Public Sub ASkiTimeTicketGivenBackByItsBarCodePaysPartOfTheTransactionAtOnce()
        CardReader()
        InTheReader("9", 3, "")
        Dim toPay As String = ""
        OnTheSaleScreen(Sub(sale)
                            Sell(sale, "DAY")
                            ' BarCodeTemposki opens the giving-back window with no card read.
                            sale.TapeProcess("BarCodeTemposki")
                            toPay = sale.lblTotalAmount.Text
                        End Sub, GivingBack("B1"))
        ' The credit line counts neither as a sale nor as a payment: 45.00 less the 7.50 of the debit line.
        Assert.Contains("37.50", toPay)
        ' B1's credit line has type 13 and 7.5, and the PAY debit is -7.5.
        Assert.Equal("13 7.5|0 -7.5", m_Root.Scalar(m_Session, "SELECT group_concat(OperationType || ' ' || Amount, '|') FROM SOperation WHERE TicketLabel = 'B1' OR TicketCode = 'PAY'"))
    End Sub

    <Fact>
    Public Sub NoCardIsReadWhileTheCardServiceOfTheCompanyIsLocked()
        CardReader()
        ' The CardService row locks company 1's card service.
        m_Root.Execute("DB/GCard.MDB", "INSERT INTO CardService VALUES ('1', 1)")
        InTheReader("C1", 1, "CRED")
        Dim messages As New List(Of String)
        OnTheSaleScreen(Sub(sale) sale.cmdMagneticCard.PerformClick(), Noting(messages))
        ' The message names the locked company, 1.
        Assert.Equal({"The card service is locked : 1"}, messages)
    End Sub

    <Fact>
    Public Sub AnExpiredCardIsRefusedAndGivenBack()
        CardReader()
        ' An expiry date long past.
        InTheReader("C1", 1, "CRED", "ExpiryDate=2001-01-01")
        Dim messages As New List(Of String)
        OnTheSaleScreen(Sub(sale)
                            sale.cmdMagneticCard.PerformClick()
                            Sell(sale, "DAY")
                        End Sub, Noting(messages))
        ' There is one message, naming the card. The card is still given back, and the DAY line
        ' keeps its full 45.0 with no discount.
        Assert.StartsWith("The card C1 expired", messages.Single())
        Assert.NotEmpty(Ejected("C1"))
        Assert.Equal(45.0, m_Root.Scalar(m_Session, "SELECT Amount FROM SOperation WHERE TicketCode = 'DAY'"))
    End Sub

    <Fact>
    Public Sub ACardOfAnotherKindIsAnUnknownSkiTimeCardAndIsGivenBack()
        CardReader()
        ' Type 4 has no card component.
        InTheReader("7", 4, "")
        Dim messages As New List(Of String)
        OnTheSaleScreen(Sub(sale) sale.cmdTempoSki.PerformClick(), Noting(messages))
        ' There is one message, FindMessage(50, 11), and the card is still given back.
        Assert.Equal({GGlobal.MMessage.FindMessage(50, 11)}, messages)
        Assert.NotEmpty(Ejected("7"))
    End Sub

    <Fact>
    Public Sub TicketsOfDifferentPricesAreNotPaidByASkiTimeCard()
        CardReader()
        ' HLF at 30.00 sits beside DAY at 45.00 in the transaction.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, Unit_Code, TaxCode, PriceMode, Printable) VALUES ('1', 'HLF', 1, 1, 'Half day', 'DAY', 'T1', 0, 0);" &
            "INSERT INTO Price VALUES ('1', 'PUB', '1', 'HLF', 1, 0, '1', 0, 'SEASON', 'ALL', '1', 'EUR', 30, NULL)")
        InTheReader("8", 3, "", "Avoir=50")
        Dim messages As New List(Of String)
        OnTheSaleScreen(Sub(sale)
                            Sell(sale, "DAY")
                            Sell(sale, "HLF")
                            sale.cmdTempoSki.PerformClick()
                        End Sub, Noting(messages))
        ' The payment is refused with FindMessage(50, 10), and no PAY line is made.
        Assert.Equal({GGlobal.MMessage.FindMessage(50, 10)}, messages)
        Assert.Equal(0L, m_Root.Scalar(m_Session, "SELECT COUNT(*) FROM SOperation WHERE TicketCode = 'PAY'"))
    End Sub

    <Fact>
    Public Sub ACardTakenOutOfTheReaderBeforeTheEndOfTheTransactionIsAskedBackUntilItIsWritten()
        CardReader()
        InTheReader("C1", 1, "CRED")
        Dim messages As New List(Of String)
        OnTheSaleScreen(Sub(sale)
                            sale.cmdMagneticCard.PerformClick()
                            ' Moving the card file out of IN stands for taking the card out after
                            ' it was read.
                            File.Move(m_Root.Combine("DEVICE", "MAGCARD", "IN", "CARD.TXT"), m_Root.Combine("C1.TXT"))
                            SellAndPay(sale, "DAY")
                        End Sub, Reloading(""), Sub(box)
                                                    File.Move(m_Root.Combine("C1.TXT"), m_Root.Combine("DEVICE", "MAGCARD", "IN", "CARD.TXT"))
                                                    Noting(messages)(box)
                                                End Sub)
        ' The box shown is the request for the card.
        Assert.Equal({"No card in the reader"}, messages)
        ' Once the card is back, it is written with the one DAY line.
        Assert.Contains("Quantity=1", Ejected("C1"))
    End Sub

    <Fact>
    Public Sub ACardWrittenAndPutBackIsReadAgainForAnotherReload()
        CardReader()
        InTheReader("D1", 0, "DEB", "Credit=10")
        Dim putBack As Action(Of Form) = Sub(question)
                                             ' The written card is moved from OUT back into IN,
                                             ' then the question is answered Yes so it is read
                                             ' again.
                                             File.Move(m_Root.Combine("DEVICE", "MAGCARD", "OUT", "D1.TXT"), m_Root.Combine("DEVICE", "MAGCARD", "IN", "CARD.TXT"))
                                             AnswerYes(question)
                                         End Sub
        ' The card is reloaded with 20, then with 5 after it is put back; the last question is
        ' answered No.
        OnTheSaleScreen(Sub(sale) sale.cmdMagneticCard.PerformClick(), Reloading("20"), putBack, Reloading("5"), AnswerNo)
        ' 10 + 20 + 5 = 35, checked on the file in IN.
        Assert.Contains("Credit=35", File.ReadAllLines(m_Root.Combine("DEVICE", "MAGCARD", "IN", "CARD.TXT")))
    End Sub
End Class
