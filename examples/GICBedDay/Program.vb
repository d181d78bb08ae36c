''' <summary>
''' The invoicing host's part for a customer's bed-day contract: GICBedDayExample company customer
''' yyyy-mm-dd loads the plug-in for the company, the customer's follow-up and its figures, makes its
''' invoices up to the day given, calculates and validates them, and prints them with their lines.
''' </summary>
Module Program
    ''' <summary>
    ''' Expects three arguments in order: the company, the customer and the day, read in the
    ''' invariant culture so the yyyy-mm-dd form does not depend on the machine's settings.
    ''' </summary>
    Function Main(ByVal args() As String) As Integer
        Dim company As New GBString(args(0)), customer As New GBString(args(1))
        Dim periodEnd As New GBDate(Date.Parse(args(2), Globalization.CultureInfo.InvariantCulture))
        Dim GI As GGInvoicing = New GIGlobal().GI
        Dim plugin As New GGICBedDay()
        ' When the plug-in's own error message is empty, the data engine's error is reported
        ' instead, so a failure in a data lookup still prints a cause.
        If Not plugin.Init(company) Then Return Fail(If(plugin.Error_Renamed.message.Message = "", New GData.GDGlobal().GD.Error, plugin.Error_Renamed))
        Dim followup As New GContractFollowup()
        ' OrElse runs Generate only once the follow-up is found, and either failure reports the
        ' data engine's error.
        If Not plugin.FindContractFollowup(company, customer, followup) OrElse Not followup.Generate() Then Return Fail(New GData.GDGlobal().GD.Error)
        Console.WriteLine("{0}, contract {1}: bed days beyond the contract {2:0.00}, invoiced {3:0.00}; sales {4:0.00}, invoiced {5:0.00}; left to invoice {6:0.00}",
                          followup.ContractCustomer.Name.Value, followup.ContractCustomer.Contract_Code.Value, followup.DTurnOver.Value, followup.DTurnOverInvoice.Value,
                          followup.TurnOver.Value, followup.TurnOverInvoice.Value, followup.InvoiceRest.Value)
        Dim made As Short = 0
        ' The day given serves as both the second and third date, with the end-date mode, and made
        ' receives by reference how many invoices were added.
        If Not followup.AddNewInvoice(New GBDate(), periodEnd, periodEnd, Nothing, New GCollectionGBString(), EIDateMode.EIDMEndDate, made) Then Return Fail(GI.Error_Renamed)
        Console.WriteLine("{0} invoice(s) made", made)
        ' Credit invoices are handled before ordinary ones; a kind with no invoice for the
        ' customer is skipped rather than failing the run.
        For Each kind As EInvoiceType In {EInvoiceType.ECreditInvoice, EInvoiceType.EInvoice}
            Dim invoice As New GInvoice()
            If Not GI.FindInvoiceWithContractCustomer(followup.ContractCustomer.CompanyCode, customer, Nothing, kind, invoice) Then Continue For
            ' Calculation comes before validation, and a failure in either ends the run with exit
            ' code 1 and the invoicing engine's error.
            If Not followup.CalculateInvoice(invoice, True, True) OrElse Not followup.ValidateInvoice(invoice, True) Then Return Fail(GI.Error_Renamed)
            Console.WriteLine("Invoice {0} ({1}) of {2:yyyy-MM-dd HH:mm:ss} to {3:yyyy-MM-dd HH:mm:ss}, dated {4:yyyy-MM-dd}", invoice.Code.Value, kind, invoice.StartDate.Value, invoice.EndDate.Value, invoice.InvoiceDate.Value)
            For Each line As GInvoiceDetail In invoice.InvoiceDetails
                Console.WriteLine("  {0,2} {1:yyyy-MM-dd} {2,-45} {3,3} x {4,6:0.00} = {5,7:0.00}  tax {6} %", line.Num, line.OperationDate.Value, line.Label.Value, line.Quantity.Value, line.UnitPrice.Value, line.Amount.Value, line.TaxRate.Value)
            Next
            Console.WriteLine("  Total {0:0.00}, of which tax {1:0.00}; to pay {2:0.00}", invoice.DetailAmount.Value, invoice.TaxAmount.Value, invoice.InvoiceAmount.Value)
        Next
        ' Returns 0 even when neither kind had an invoice to print.
        Return 0
    End Function

    Private Function Fail(ByVal [Error] As GError) As Integer
        Console.Error.WriteLine([Error].ToString())
        Return 1
    End Function
End Module
