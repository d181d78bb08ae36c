''' <summary>Makes the driver of a printer from its type.</summary>
Public Class GGPrinterFactory
    ''' <summary>A driver for the printer, or Nothing when no driver drives its type.</summary>
    Public Shared Function CreatePrinterDriver(ByVal Printer As GPrinter) As GPrinterDriver
        Dim driver As GPrinterDriver
        Select Case Printer.PrinterType.Code
            Case EPrinterType.ePrinterTicket
                driver = New PrinterDevices.TicketPrinterDevice()
            Case EPrinterType.ePrinterDocument, EPrinterType.ePrinterLabel
                driver = New PrinterDevices.DocumentPrinterDevice()
            Case EPrinterType.ePaymentTerminal
                driver = New PrinterDevices.PaymentTerminalDevice()
            Case Else
                Return Nothing
        End Select
        driver.Printer = Printer
        Return driver
    End Function
End Class
