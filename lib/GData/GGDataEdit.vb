Imports GBasic

''' <summary>
''' The values that the printing formats print. The sale till sets them before each
''' GPrintingFormat.PrepareToEdit; a format names each by its name without "ToEdit".
''' </summary>
Partial Public Class GGData
    Public ReadOnly CompanyToEdit As New GBString()
    Public ReadOnly UserToEdit As New GBString()
    Public ReadOnly CashDeskToEdit As New GBString()
    Public ReadOnly CashDeskModelToEdit As New GBString()
    Public ReadOnly AccountingDateToEdit As New GBDate()
    Public ReadOnly StartValidityDateToEdit As New GBDate()
    Public ReadOnly StopValidityDateToEdit As New GBDate()
    Public ReadOnly VoucherToEdit As New GBString()
    Public ReadOnly ContractCustomerToEdit As New GBString()
    Public ReadOnly PriceGroupToEdit As New GBString()
    Public ReadOnly CardNumberToEdit As New GBString()
    Public ReadOnly LoyaltyCardCreationToEdit As New GBDate()
    Public ReadOnly LoyaltyCardDeliveryToEdit As New GBDate()
    Public ReadOnly LoyaltyCardExpirationToEdit As New GBDate()
    Public ReadOnly LoyaltyContractCodeToEdit As New GBString()
    Public ReadOnly LoyaltyContractLabelToEdit As New GBString()
    ''' <summary>The ticket printed.</summary>
    Public TicketToEdit As New GTicket()
    ''' <summary>The main ticket of a link ticket printed (its Code, Label and MinUnit, the usage sold).</summary>
    Public ReadOnly MainTicketToEdit As New GTicket()
    Public UseTicketToEdit As Short
    Public QuantitySaleToEdit As Integer
    Public OperationDateToEdit As Date
    Public OrderNumberToEdit As String = ""
    ''' <summary>The discount rate of the price (a percentage).</summary>
    Public DiscountRateToEdit As Double
    Public NumTicketToEdit As Integer
    Public NumControlTicketToEdit As Integer
    Public NumMainControlTicketToEdit As Integer
    ''' <summary>The price of the ticket with its link tickets and deposits.</summary>
    Public PriceToEdit As Double
    ''' <summary>PriceToEdit in the second currency, as written.</summary>
    Public PriceEUROToEdit As String = ""
    ''' <summary>The unit price of the ticket alone.</summary>
    Public UnitPrice As Double
    Public TaxRate As Double
    ''' <summary>The tickets printed with the main ticket.</summary>
    Public LinkTicketCodesToEdit As New List(Of LinkTicketInfo)
    ''' <summary>The position (from 1) of the link ticket that the next {LinkTicketCode} prints.</summary>
    Public NumLinkTicketCodeToEdit As Integer = 1
    ''' <summary>The position (from 1) of the link ticket that the next {LinkTicketLabel} prints.</summary>
    Public NumLinkTicketLabelToEdit As Integer = 1

    ''' <summary>Clears the values of the client of the ticket: his card and his loyalty contract.</summary>
    Public Sub ResetAllClientValues()
        CardNumberToEdit.Value = ""
        LoyaltyCardCreationToEdit.SetDateNull()
        LoyaltyCardDeliveryToEdit.SetDateNull()
        LoyaltyCardExpirationToEdit.SetDateNull()
        LoyaltyContractCodeToEdit.Value = ""
        LoyaltyContractLabelToEdit.Value = ""
    End Sub

    ''' <summary>A line of a printing format with each {Name} replaced by the value it names.</summary>
    Friend Function EditLine(ByVal Line As String) As String
        Dim result As New Text.StringBuilder()
        Dim position As Integer = 0
        Do
            Dim open As Integer = Line.IndexOf("{"c, position)
            Dim close As Integer = If(open < 0, -1, Line.IndexOf("}"c, open))
            If close < 0 Then
                result.Append(Line.Substring(position))
                Return result.ToString()
            End If
            result.Append(Line, position, open - position)
            result.Append(EditValue(Line.Substring(open + 1, close - open - 1)))
            position = close + 1
        Loop
    End Function

    Private Shared Function EditDate(ByVal Value As GBDate) As String
        Return Value.DateFormatString
    End Function

    ''' <summary>
    ''' The text of a value that a printing format names; a name it doesn't know stays as it is
    ''' written, between braces.
    ''' </summary>
    Private Function EditValue(ByVal Name As String) As String
        Select Case Name.Trim().ToUpperInvariant()
            Case "COMPANY" : Return CompanyToEdit.Value
            Case "USER" : Return UserToEdit.Value
            Case "CASHDESK" : Return CashDeskToEdit.Value
            Case "CASHDESKMODEL" : Return CashDeskModelToEdit.Value
            Case "ACCOUNTINGDATE" : Return EditDate(AccountingDateToEdit)
            Case "STARTVALIDITYDATE" : Return EditDate(StartValidityDateToEdit)
            Case "STOPVALIDITYDATE" : Return EditDate(StopValidityDateToEdit)
            Case "OPERATIONDATE" : Return If(OperationDateToEdit = Date.MinValue, "", OperationDateToEdit.ToString("g"))
            Case "VOUCHER" : Return VoucherToEdit.Value
            Case "CONTRACTCUSTOMER" : Return ContractCustomerToEdit.Value
            Case "PRICEGROUP" : Return PriceGroupToEdit.Value
            Case "ORDERNUMBER" : Return OrderNumberToEdit
            Case "CARDNUMBER" : Return CardNumberToEdit.Value
            Case "LOYALTYCARDCREATION" : Return EditDate(LoyaltyCardCreationToEdit)
            Case "LOYALTYCARDDELIVERY" : Return EditDate(LoyaltyCardDeliveryToEdit)
            Case "LOYALTYCARDEXPIRATION" : Return EditDate(LoyaltyCardExpirationToEdit)
            Case "LOYALTYCONTRACTCODE" : Return LoyaltyContractCodeToEdit.Value
            Case "LOYALTYCONTRACTLABEL" : Return LoyaltyContractLabelToEdit.Value
            Case "TICKET" : Return TicketToEdit.Label.Value
            Case "TICKETCODE" : Return TicketToEdit.Code.Value & UseTicketToEdit
            Case "MAINTICKET" : Return MainTicketToEdit.Label.Value
            Case "MAINTICKETCODE" : Return If(MainTicketToEdit.Code.Value = "", "", MainTicketToEdit.Code.Value & MainTicketToEdit.MinUnit)
            Case "USETICKET" : Return CStr(UseTicketToEdit)
            Case "QUANTITYSALE" : Return CStr(QuantitySaleToEdit)
            Case "DISCOUNTRATE" : Return If(DiscountRateToEdit = 0, "", DiscountRateToEdit & " %")
            Case "NUMTICKET" : Return CStr(NumTicketToEdit)
            Case "NUMCONTROLTICKET" : Return CStr(NumControlTicketToEdit)
            Case "NUMMAINCONTROLTICKET" : Return If(NumMainControlTicketToEdit = 0, "", CStr(NumMainControlTicketToEdit))
            Case "PRICE" : Return If(MainCurrency Is Nothing, CStr(PriceToEdit), MainCurrency.FormatCurr(PriceToEdit))
            Case "PRICEEURO" : Return PriceEUROToEdit
            Case "UNITPRICE" : Return If(MainCurrency Is Nothing, CStr(UnitPrice), MainCurrency.FormatCurr(UnitPrice))
            Case "TAXRATE" : Return TaxRate & " %"
            Case "LINKTICKETCODE"
                If LinkTicketCodesToEdit Is Nothing OrElse NumLinkTicketCodeToEdit > LinkTicketCodesToEdit.Count Then Return ""
                Dim link As LinkTicketInfo = LinkTicketCodesToEdit(NumLinkTicketCodeToEdit - 1)
                NumLinkTicketCodeToEdit += 1
                Return link.Code & link.Usage
            Case "LINKTICKETLABEL"
                If LinkTicketCodesToEdit Is Nothing OrElse NumLinkTicketLabelToEdit > LinkTicketCodesToEdit.Count Then Return ""
                Dim link As LinkTicketInfo = LinkTicketCodesToEdit(NumLinkTicketLabelToEdit - 1)
                NumLinkTicketLabelToEdit += 1
                Return If(link.Quantity > 1, link.Quantity & " x ", "") & link.Label
            Case Else
                Return "{" & Name & "}"
        End Select
    End Function
End Class
