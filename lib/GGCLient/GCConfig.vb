Imports GBasic

''' <summary>
''' The settings of the client server for a company (its row of table Config): the card system of
''' its loyalty cards, what the till does with a card that is no longer valid, the deposit of a new
''' card, and how the orders are printed, invoiced and paid.
''' </summary>
Public Class GCConfig
    ''' <summary>The card system of the company's cards (a number, "" when not set).</summary>
    Public ReadOnly CardSystemCode As New GBString()
    ''' <summary>The cashier is warned when a card read is blocked or expired.</summary>
    Public ReadOnly WarnIfNotValid As New GBBoolean()
    ''' <summary>A client may still be chosen through a card that is no longer valid.</summary>
    Public ReadOnly NVCClientSelection As New GBBoolean()
    ''' <summary>The ticket (code and usage) of the deposit charged for a new card; "" when cards are free.</summary>
    Public ReadOnly CautionTicketCode As New GBString()
    ''' <summary>The support the orders are printed on.</summary>
    Public ReadOnly OrderPrintingSupport As New GBString()
    ''' <summary>Whether an invoice is printed when a modified order is saved back.</summary>
    Public OrderInvoice As EOrderInvoice
    ''' <summary>The payment type that ends the sale of an order.</summary>
    Public ReadOnly OrderEndPaymentType As New GBString()
    ''' <summary>The payment type (and its company) in which orders and payment orders are credited.</summary>
    Public ReadOnly OCreditPayment_CompanyCode As New GBString()
    Public ReadOnly OrderCreditPaymentType As New GBString()

    ''' <summary>
    ''' Reads the settings of a company, which becomes the company of the engine. False, with
    ''' GGC.Error set, when the company has none; the settings are then empty.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBString) As Boolean
        Dim ggc As GGGCLient = GGGCLient.GGC
        ggc.SetCompany(CompanyCode)
        Dim row As DataRow = ggc.FindRow("GCConfig", "Find", "Client settings of company " & GGGCLient.Text(CompanyCode), "SELECT * FROM Config WHERE CompanyCode = @p0", GGGCLient.Text(CompanyCode))
        CardSystemCode.SQLToVB(If(row Is Nothing, Nothing, row("CardSystemCode")))
        WarnIfNotValid.SQLToVB(If(row Is Nothing, Nothing, row("WarnIfNotValid")))
        NVCClientSelection.SQLToVB(If(row Is Nothing, Nothing, row("NVCClientSelection")))
        CautionTicketCode.SQLToVB(If(row Is Nothing, Nothing, row("CautionTicketCode")))
        OrderPrintingSupport.SQLToVB(If(row Is Nothing, Nothing, row("OrderPrintingSupport")))
        OrderInvoice = CType(CInt(GBConvert.FieldNumber(If(row Is Nothing, Nothing, row("OrderInvoice")))), EOrderInvoice)
        OrderEndPaymentType.SQLToVB(If(row Is Nothing, Nothing, row("OrderEndPaymentType")))
        OCreditPayment_CompanyCode.SQLToVB(If(row Is Nothing, Nothing, row("OCreditPayment_CompanyCode")))
        OrderCreditPaymentType.SQLToVB(If(row Is Nothing, Nothing, row("OrderCreditPaymentType")))
        Return row IsNot Nothing
    End Function
End Class
