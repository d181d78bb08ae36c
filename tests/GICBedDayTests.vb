Imports GBasic
Imports GInvoicing
Imports GICBedDay

''' <summary>
''' The bed-day contract plug-in's jobs, through GGICBedDay and GContractFollowup as the invoicing
''' host joins them, on a fresh root holding the example data (examples/GICBedDay-*.sql).
''' </summary>
Public Class GICBedDayTests
    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test gets its own root and
    ''' its own plug-in object.
    ''' </summary>
    Private ReadOnly m_Root As New TestRoot()
    Private ReadOnly m_Plugin As New GGICBedDay()
    Private ReadOnly m_Company As New GBString("1")
    ''' <summary>
    ''' Shared by every test in the class; it reads back the invoices the follow-up writes.
    ''' </summary>
    Private Shared ReadOnly GI As GGInvoicing = New GIGlobal().GI

    Public Sub New()
        ' Loads the example data into the two databases before each test, so no test sees another
        ' test's invoices or sales.
        m_Root.Execute("DB/GData.MDB", File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GICBedDay-data.sql")))
        m_Root.Execute("DB/GAccount.MDB", File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GICBedDay-sales.sql")))
        ' Each test then starts from an uninitialised plug-in; the missing-file test clears the
        ' flag again before each of its Init calls.
        GICBedDay.GGlobal.InitOK = False ' a new process
    End Sub

    ''' <summary>
    ''' Init must succeed before FindContractFollowup is called. HOTEL is the customer on the
    ''' bed-day contract, and CLUB is the one refused as invoiced by group.
    ''' </summary>
    Private Function Followup(Optional ByVal customer As String = "HOTEL") As GContractFollowup
        Assert.True(m_Plugin.Init(m_Company))
        Dim f As New GContractFollowup()
        Assert.True(m_Plugin.FindContractFollowup(m_Company, New GBString(customer), f))
        Return f
    End Function

    ''' <summary>Invoices up to a day as the host does and reads back the invoice of a type made.</summary>
    Private Shared Function Invoice(ByVal f As GContractFollowup, ByVal periodEnd As Date, ByVal kind As EInvoiceType, Optional ByRef made As Short = 0) As GInvoice
        ' Passes an empty start date and the period end as both dates, in end-date mode. made
        ' receives the number of invoices created, and only the invoice of the requested kind is
        ' read back.
        Assert.True(f.AddNewInvoice(New GBDate(), New GBDate(periodEnd), New GBDate(periodEnd), Nothing, New GCollectionGBString(), EIDateMode.EIDMEndDate, made))
        Dim found As New GInvoice()
        Assert.True(GI.FindInvoiceWithContractCustomer(f.ContractCustomer.CompanyCode, f.ContractCustomer.Code, Nothing, kind, found))
        Return found
    End Function

    ''' <summary>
    ''' Formats each detail as date, quantity, unit price, amount and tax rate, for example "02-06
    ''' 3x40=120 20%".
    ''' </summary>
    Private Shared Function Lines(ByVal i As GInvoice) As String()
        Return i.InvoiceDetails.Select(Function(d) String.Format("{0:MM-dd} {1}x{2}={3} {4}%", d.OperationDate.Value, d.Quantity.Value, d.UnitPrice.Value, d.Amount.Value, d.TaxRate.Value)).ToArray()
    End Function

    <Fact>
    Public Sub InitOpensTheCompanyAndTheMessages()
        Assert.True(m_Plugin.Init(m_Company))
        Assert.Equal("Snow valley lifts", m_Plugin.Company.Name.Value)
        Assert.Equal("billed beyond the contract", GICBedDay.GGlobal.MMessage.FindMessage(EMessage.EError, 1))
    End Sub

    <Fact>
    Public Sub FindContractFollowupLoadsTheCustomerAndItsContract()
        Dim f As GContractFollowup = Followup()
        Assert.Equal("Hotel des Alpes", f.ContractCustomer.Name.Value)
        Assert.Equal(2, f.Contract.NumberOfDay)
        Assert.Equal("DAY", f.Contract.Ticket_Code.Value)
    End Sub

    <Fact>
    Public Sub GenerateAddsTheDaysBeyondTheContractToTheRestToInvoice()
        Dim f As GContractFollowup = Followup()
        Assert.True(f.Generate())
        ' 02-05..07 3 a day, 02-06 2 more, 02-09 4, 02-12 2, 02-20 5; 2 a day covered
        Assert.Equal(6, f.DTurnOverDetails.Count)
        ' Passes used beyond the 2 covered each day: 02-05 1, 02-06 3, 02-07 1, 02-09 2, 02-12 0
        ' and 02-20 3. At 40 before 02-07 and 50 from then on, that gives 460.
        Assert.Equal(1 * 40 + 3 * 40 + 1 * 50 + 2 * 50 + 3 * 50, f.DTurnOver.Value, 6)
        Assert.Equal(50, f.TurnOver.Value, 6)
        ' The rest to invoice is the extra-day turnover plus TurnOver: 460 + 50.
        Assert.Equal(460 + 50, f.InvoiceRest.Value, 6)
    End Sub

    <Fact>
    Public Sub AddNewInvoiceBillsTheDaysBeyondTheContractAtTheirDatedPrice()
        Dim made As Short
        Dim credit As GInvoice = Invoice(Followup(), #2/15/2026#, EInvoiceType.ECreditInvoice, made)
        Assert.Equal(2, made) ' and the invoice of the sale paid for
        Assert.Equal(#12/1/2025#, credit.StartDate.Value)
        Assert.Equal(#2/15/2026 11:59:59 PM#, credit.EndDate.Value)
        ' The 02-20 day lies after the 02-15 period end, so it is left out. 02-12 stays as a zero
        ' line.
        Assert.Equal({"02-05 1x40=40 20%", "02-06 3x40=120 20%", "02-07 1x50=50 20%", "02-09 2x50=100 10%", "02-12 0x50=0 10%"}, Lines(credit))
        Assert.Equal("2 passes used, 0 billed (within the contract)", credit.InvoiceDetails(5).Label.Value)
        Assert.Equal(310, credit.InvoiceAmount.Value, 6)
        ' Tax is taken out of tax-inclusive amounts: 210 × 20 / 120 = 35 and 100 × 10 / 110 ≈
        ' 9.09. The check at 6 decimals only passes because the amount is held to cents.
        Assert.Equal(35 + 9.09, credit.TaxAmount.Value, 6) ' 210 at 20 %, 100 at 10 %
    End Sub

    <Fact>
    Public Sub CalculateInvoiceReplacesTheLinesFromTheSalesOfNow()
        Dim f As GContractFollowup = Followup()
        Dim credit As GInvoice = Invoice(f, #2/15/2026#, EInvoiceType.ECreditInvoice)
        ' A late sale of 3 day passes valid from 02-14, added after the invoice was made. With 2
        ' covered, 1 is billed at 50, so the total becomes 310 + 50 = 360.
        m_Root.Execute("DB/GAccount.MDB", "INSERT INTO SaleOperation (CompanyCode, OperationDate, ContractCustomerCode, TicketCompanyCode, TicketCode, TicketMinUnit, TicketUsage, TicketQuantity, StartValidityDate, Amount) VALUES ('1', '2026-02-13 17:00:00', 'HOTEL', '1', 'DAY', 1, 1, 3, '2026-02-14 00:00:00', 0)")
        Assert.True(f.CalculateInvoice(credit, True, True))
        Assert.Equal("02-14 1x50=50 10%", Lines(credit).Last())
        Assert.Equal(360, credit.InvoiceAmount.Value, 6)
        ' Counts the rows stored for this invoice, so the recalculated lines are checked in the
        ' database and not only in memory.
        Assert.Equal(6L, m_Root.Scalar("DB/GInvoicing.MDB", "SELECT COUNT(*) FROM InvoiceDetail WHERE Invoice_Code = '" & credit.Code.Value & "'"))
    End Sub

    <Fact>
    Public Sub AnInvoiceOfSalesGetsNoExtraLinesFromTheContract()
        Dim f As GContractFollowup = Followup()
        Dim sales As GInvoice = Invoice(f, #2/15/2026#, EInvoiceType.EInvoice)
        Assert.True(f.CalculateInvoice(sales, True, True))
        Assert.Equal({"02-10 1x50=50 10%"}, Lines(sales))
        ' 50 × 10 / 110 ≈ 4.545, held as 4.55.
        Assert.Equal(4.55, sales.TaxAmount.Value, 6)
    End Sub

    <Fact>
    Public Sub ValidatedInvoicesMoveTheFollowUpOn()
        Dim f As GContractFollowup = Followup()
        ' Both invoices of the period are validated before the next one is asked for.
        For Each kind As EInvoiceType In {EInvoiceType.ECreditInvoice, EInvoiceType.EInvoice}
            Dim made As GInvoice = Invoice(f, #2/15/2026#, kind)
            Assert.True(f.ValidateInvoice(made, True))
        Next
        Dim next_ As GInvoice = Invoice(f, #2/28/2026#, EInvoiceType.ECreditInvoice)
        Assert.Equal(#2/16/2026#, next_.StartDate.Value)
        ' Only 02-20 is left: 5 passes used less 2 covered gives 3 × 50.
        Assert.Equal({"02-20 3x50=150 10%"}, Lines(next_))
    End Sub

    <Fact>
    Public Sub ACustomerInvoicedByGroupIsRefused()
        Dim f As GContractFollowup = Followup("CLUB")
        Assert.False(f.AddNewInvoice(New GBDate(), New GBDate(#2/15/2026#), New GBDate(#2/15/2026#), Nothing, New GCollectionGBString(), EIDateMode.EIDMEndDate, 0))
        Assert.Equal("This customer is invoiced by group: its bed-day contract can't invoice it.", GI.Error_Renamed.message.Message)
        Assert.Equal("Ski club", GI.Error_Renamed.Info)
        ' The refusal writes no invoice at all.
        Assert.Equal(0L, m_Root.Scalar("DB/GInvoicing.MDB", "SELECT COUNT(*) FROM Invoice"))
    End Sub

    <Fact>
    Public Sub InitFailsWithoutItsIniOrMessageFileAndSaysWhich()
        Dim shown As New List(Of String)
        ' Each file is removed in turn and written back afterwards, so the second Init fails only
        ' on its own missing file.
        For Each missing As String In {m_Root.Combine("INI", "GICBedDay.ini"), m_Root.Combine("Message", "GICBedDay.MSG")}
            Dim kept As String = File.ReadAllText(missing)
            File.Delete(missing)
            GICBedDay.GGlobal.InitOK = False
            ' Answering counts the message boxes shown while Init runs. Exactly one is expected,
            ' and closing it lets Init return.
            Assert.Equal(1, TestRoot.Answering(Sub() Assert.False(New GGICBedDay().Init(m_Company)), Sub(box)
                                                                                                      shown.Add(GUISaleTests.MessageBoxText(box))
                                                                                                      box.Close()
                                                                                                  End Sub))
            File.WriteAllText(missing, kept)
        Next
        Assert.Equal({"Cannot read the message file name in the configuration file GICBedDay.ini", "Cannot read the message file GICBedDay"}, shown)
    End Sub
End Class
