Imports GBasic

''' <summary>
''' The lookups of the data engine. Each FindX reads an entity by its keys into the object given,
''' filled in place (or made when it is Nothing); False, with Error set, when it is not found.
''' </summary>
Partial Public Class GGData
    Public Function FindCompany(ByVal Code As GBString, ByRef Company As GCompany) As Boolean
        Return FindInto(Company, "FindCompany", "Company " & Text(Code), "SELECT * FROM Company WHERE Code = @p0", Text(Code))
    End Function

    Public Function FindCashDesk(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef CashDesk As GCashDesk) As Boolean
        Return FindInto(CashDesk, "FindCashDesk", "Cash desk " & Text(Code), "SELECT * FROM CashDesk WHERE CompanyCode = @p0 AND Code = @p1", Text(CompanyCode), Text(Code))
    End Function

    ''' <summary>The cash desk of a company that a computer's lock key names.</summary>
    Public Function FindCashDeskWithLockKey(ByVal CompanyCode As GBString, ByVal LockKey As GBString, ByRef CashDesk As GCashDesk) As Boolean
        Return FindInto(CashDesk, "FindCashDeskWithLockKey", "Cash desk of lock key " & Text(LockKey), "SELECT * FROM CashDesk WHERE CompanyCode = @p0 AND LockKey = @p1 AND LockKey <> ''", Text(CompanyCode), Text(LockKey))
    End Function

    ''' <summary>The cash desk of a company on this computer (its lock key).</summary>
    Public Function FindMyLocalCashDesk(ByVal CompanyCode As GBString, ByRef CashDesk As GCashDesk) As Boolean
        Return FindCashDeskWithLockKey(CompanyCode, New GBString(StationLockKey()), CashDesk)
    End Function

    Public Function FindCashDeskModel(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef CashDeskModel As GCashDeskModel) As Boolean
        Return FindInto(CashDeskModel, "FindCashDeskModel", "Point of sale " & Text(Code), "SELECT * FROM CashDeskModel WHERE CompanyCode = @p0 AND Code = @p1", Text(CompanyCode), Text(Code))
    End Function

    Public Function FindCashier(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Cashier As GCashier) As Boolean
        Return FindInto(Cashier, "FindCashier", "User " & Text(Code), "SELECT * FROM Cashier WHERE CompanyCode = @p0 AND Code = @p1", Text(CompanyCode), Text(Code))
    End Function

    ''' <summary>Finds a cashier and checks his password.</summary>
    Public Function ConnectCashier(ByVal CompanyCode As GBString, ByVal UserCode As GBString, ByVal Password As GBString, ByRef Cashier As GCashier) As Boolean
        Return FindCashier(CompanyCode, UserCode, Cashier) AndAlso Cashier.ValidatePassword(Password)
    End Function

    ''' <summary>
    ''' Signs a cashier in on this computer: finds him (checking his password when CheckPassword)
    ''' and the company's cash desk of this computer's lock key.
    ''' </summary>
    Public Function Connect(ByVal CompanyCode As GBString, ByVal UserCode As GBString, ByVal Password As GBString, ByVal CheckPassword As Boolean, ByRef Cashier As GCashier, ByRef CashDesk As GCashDesk) As Boolean
        If Not FindCashier(CompanyCode, UserCode, Cashier) Then Return False
        If CheckPassword AndAlso Not Cashier.ValidatePassword(Password) Then Return False
        Return FindMyLocalCashDesk(CompanyCode, CashDesk)
    End Function

    ''' <summary>The contract customer, filled in place (the invoicing plug-in keeps the object).</summary>
    Public Function FindContractCustomer(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef ContractCustomer As GContractCustomer) As Boolean
        Return FindInto(ContractCustomer, "FindContractCustomer", "Contract customer " & Text(Code), "SELECT * FROM ContractCustomer WHERE CompanyCode = @p0 AND Code = @p1", Text(CompanyCode), Text(Code))
    End Function

    ''' <summary>A card contract.</summary>
    Public Function FindContract(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Contract As GContract) As Boolean
        Return FindInto(Contract, "FindContract", "Contract " & Text(Code), "SELECT * FROM Contract WHERE CompanyCode = @p0 AND Code = @p1", Text(CompanyCode), Text(Code))
    End Function

    ''' <summary>A currency by its code alone (the first company's when several have it).</summary>
    Public Function FindCurrency(ByVal Code As GBString, ByRef Currency As GCurrency) As Boolean
        Return FindInto(Currency, "FindCurrency", "Currency " & Text(Code), "SELECT * FROM TCurrency WHERE Code = @p0 ORDER BY CompanyCode", Text(Code))
    End Function

    Public Function FindCurrency(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Currency As GCurrency) As Boolean
        Return FindInto(Currency, "FindCurrency", "Currency " & Text(Code), "SELECT * FROM TCurrency WHERE CompanyCode = @p0 AND Code = @p1", Text(CompanyCode), Text(Code))
    End Function

    Public Function FindCustomerType(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef CustomerType As GCustomerType) As Boolean
        Return FindInto(CustomerType, "FindCustomerType", "Customer type " & Text(Code), "SELECT * FROM CustomerType WHERE CompanyCode = @p0 AND Code = @p1", Text(CompanyCode), Text(Code))
    End Function

    Public Function FindPriceGroup(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef PriceGroup As GPriceGroup) As Boolean
        Return FindInto(PriceGroup, "FindPriceGroup", "Price group " & Text(Code), "SELECT * FROM PriceGroup WHERE CompanyCode = @p0 AND Code = @p1", Text(CompanyCode), Text(Code))
    End Function

    ''' <summary>The price group of a company (GCompany.PriceGroup_Code).</summary>
    Public Function FindDefaultPriceGroup(ByVal CompanyCode As GBString, ByRef PriceGroup As GPriceGroup) As Boolean
        Dim company As New GCompany()
        Return FindCompany(CompanyCode, company) AndAlso FindPriceGroup(CompanyCode, company.PriceGroup_Code, PriceGroup)
    End Function

    Public Function FindMoreInfo(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef MoreInfo As GMoreInfo) As Boolean
        Return FindInto(MoreInfo, "FindMoreInfo", "More info " & Text(Code), "SELECT * FROM MoreInfo WHERE CompanyCode = @p0 AND Code = @p1", Text(CompanyCode), Text(Code))
    End Function

    Public Function FindPaper(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Paper As GPaper) As Boolean
        Return FindInto(Paper, "FindPaper", "Paper " & Text(Code), "SELECT * FROM Paper WHERE CompanyCode = @p0 AND Code = @p1", Text(CompanyCode), Text(Code))
    End Function

    ''' <summary>A payment type by its code alone (the first company's when several have it).</summary>
    Public Function FindPaymentType(ByVal Code As GBString, ByRef PaymentType As GPaymentType) As Boolean
        Return FindInto(PaymentType, "FindPaymentType", "Payment type " & Text(Code), "SELECT * FROM PaymentType WHERE Code = @p0 ORDER BY CompanyCode", Text(Code))
    End Function

    Public Function FindPaymentType(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef PaymentType As GPaymentType) As Boolean
        Return FindInto(PaymentType, "FindPaymentType", "Payment type " & Text(Code), "SELECT * FROM PaymentType WHERE CompanyCode = @p0 AND Code = @p1", Text(CompanyCode), Text(Code))
    End Function

    ''' <summary>
    ''' The price of a ticket in a price group for a period type, in a currency (any company's
    ''' currency of that code when CurrencyCompanyCode is Nothing).
    ''' </summary>
    Public Function FindPrice(ByVal PriceGroupCompanyCode As GBString, ByVal PriceGroupCode As GBString, ByVal TicketCompanyCode As GBString, ByVal TicketCode As GBString, ByVal TicketMinUnit As Short,
                              ByVal PeriodTypeCompanyCode As GBString, ByVal CalendarCode As GBString, ByVal CalendarType As ECalendarType, ByVal PeriodTypeCode As GBString,
                              ByVal CurrencyCompanyCode As GBString, ByVal CurrencyCode As GBString, ByRef Price As GPrice) As Boolean
        Return FindPriceOfUsage(PriceGroupCompanyCode, PriceGroupCode, TicketCompanyCode, TicketCode, TicketMinUnit, TicketMinUnit, PeriodTypeCompanyCode, CalendarCode, CalendarType, PeriodTypeCode, CurrencyCompanyCode, CurrencyCode, Price)
    End Function

    ''' <summary>The same, for a ticket and a period type of the price group's company.</summary>
    Public Function FindPrice(ByVal PriceGroupCompanyCode As GBString, ByVal PriceGroupCode As GBString, ByVal TicketCode As GBString, ByVal TicketMinUnit As Short,
                              ByVal CalendarCode As GBString, ByVal CalendarType As ECalendarType, ByVal PeriodTypeCode As GBString, ByVal CurrencyCode As GBString, ByRef Price As GPrice) As Boolean
        Return FindPriceOfUsage(PriceGroupCompanyCode, PriceGroupCode, PriceGroupCompanyCode, TicketCode, TicketMinUnit, TicketMinUnit, PriceGroupCompanyCode, CalendarCode, CalendarType, PeriodTypeCode, Nothing, CurrencyCode, Price)
    End Function

    ''' <summary>
    ''' A price of table Price for a usage: a row of that usage wins over a row for all usages
    ''' (Ticket_Usage 0).
    ''' </summary>
    Friend Function FindPriceOfUsage(ByVal PriceGroupCompanyCode As GBString, ByVal PriceGroupCode As GBString, ByVal TicketCompanyCode As GBString, ByVal TicketCode As GBString, ByVal TicketMinUnit As Short, ByVal Usage As Short,
                                     ByVal PeriodTypeCompanyCode As GBString, ByVal CalendarCode As GBString, ByVal CalendarType As ECalendarType, ByVal PeriodTypeCode As GBString,
                                     ByVal CurrencyCompanyCode As GBString, ByVal CurrencyCode As GBString, ByRef Price As GPrice) As Boolean
        Dim row As DataRow = FindRow("GGData", "FindPrice", "Price of ticket " & Text(TicketCode) & " in price group " & Text(PriceGroupCode),
            "SELECT Price, DiscountPrice FROM Price WHERE CompanyCode = @p0 AND PriceGroup_Code = @p1 AND Ticket_CompanyCode = @p2 AND Ticket_Code = @p3 AND Ticket_MinUnit = @p4" &
            " AND (Ticket_Usage = 0 OR Ticket_Usage = @p5) AND PeriodType_CompanyCode = @p6 AND Calendar_Code = @p7 AND Calendar_Type = @p8 AND PeriodType_Code = @p9" &
            " AND (@p10 = '' OR Currency_CompanyCode = @p10) AND Currency_Code = @p11 ORDER BY Ticket_Usage DESC",
            Text(PriceGroupCompanyCode), Text(PriceGroupCode), Text(TicketCompanyCode), Text(TicketCode), TicketMinUnit, Usage,
            Text(PeriodTypeCompanyCode), Text(CalendarCode), CInt(CalendarType), Text(PeriodTypeCode), Text(CurrencyCompanyCode), Text(CurrencyCode))
        If row Is Nothing Then Return False
        If Price Is Nothing Then Price = New GPrice()
        Price.Load(row)
        Return True
    End Function

    ''' <summary>The calendar of a kind with a code.</summary>
    Public Function FindCalendar(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal CalendarType As ECalendarType, ByRef Calendar As GCalendar) As Boolean
        Return FindInto(Calendar, "FindCalendar", "Calendar " & Text(Code), "SELECT * FROM Calendar WHERE CompanyCode = @p0 AND Code = @p1 AND CType = @p2", Text(CompanyCode), Text(Code), CInt(CalendarType))
    End Function

    Public Function FindPrintingFormat(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef PrintingFormat As GPrintingFormat) As Boolean
        Return FindInto(PrintingFormat, "FindPrintingFormat", "Printing format " & Text(Code), "SELECT * FROM PrintingFormat WHERE CompanyCode = @p0 AND Code = @p1", Text(CompanyCode), Text(Code))
    End Function

    Public Function FindSupport(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Support As GSupport) As Boolean
        Return FindInto(Support, "FindSupport", "Support " & Text(Code), "SELECT * FROM Support WHERE CompanyCode = @p0 AND Code = @p1", Text(CompanyCode), Text(Code))
    End Function

    Public Function FindAccount(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Account As GAccount) As Boolean
        Return FindInto(Account, "FindAccount", "Account " & Text(Code), "SELECT * FROM Account WHERE CompanyCode = @p0 AND Code = @p1", Text(CompanyCode), Text(Code))
    End Function

    ''' <summary>The rate (a percentage) of a tax code in force on a date: the one of the latest start on or before it.</summary>
    Public Function FindTaxRate(ByVal CompanyCode As GBString, ByVal TaxCode As GBString, ByVal RateDate As GBDate, ByRef TaxRate As GBDouble) As Boolean
        Dim row As DataRow = FindRow("GGData", "FindTaxRate", "Tax rate " & Text(TaxCode), "SELECT Rate FROM TaxRate WHERE CompanyCode = @p0 AND Code = @p1 AND StartDate <= @p2 ORDER BY StartDate DESC",
            Text(CompanyCode), Text(TaxCode), DateParameter(If(RateDate Is Nothing, Now, RateDate.Value)))
        If row Is Nothing Then Return False
        If TaxRate Is Nothing Then TaxRate = New GBDouble()
        TaxRate.SQLToVB(row("Rate"))
        Return True
    End Function

    Public Function FindTaxRate(ByVal CompanyCode As GBString, ByVal TaxCode As GBString, ByVal RateDate As Date, ByRef TaxRate As GBDouble) As Boolean
        Return FindTaxRate(CompanyCode, TaxCode, New GBDate(RateDate), TaxRate)
    End Function

    ''' <summary>A ticket by its key: company, code and MinUnit.</summary>
    Public Function FindTicket(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal MinUnit As Short, ByRef Ticket As GTicket) As Boolean
        Return FindInto(Ticket, "FindTicket", "Ticket " & Text(Code) & MinUnit, "SELECT * FROM Ticket WHERE CompanyCode = @p0 AND Code = @p1 AND MinUnit = @p2", Text(CompanyCode), Text(Code), MinUnit)
    End Function

    ''' <summary>A ticket by its code and a usage: the one whose MinUnit..MaxUnit holds the usage.</summary>
    Public Function FindTicketWithoutKey(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean
        Return FindInto(Ticket, "FindTicketWithoutKey", "Ticket " & Text(Code) & Usage, "SELECT * FROM Ticket WHERE CompanyCode = @p0 AND Code = @p1 AND MinUnit <= @p2 AND MaxUnit >= @p2 ORDER BY MinUnit DESC", Text(CompanyCode), Text(Code), Usage)
    End Function

    ''' <summary>A ticket by its key, sold by a price group of the ticket's company.</summary>
    Public Function FindTicketInPG(ByVal PriceGroupCode As GBString, ByVal TicketCompanyCode As GBString, ByVal Code As GBString, ByVal MinUnit As Short, ByRef Ticket As GTicket) As Boolean
        Dim priceGroup As New GPriceGroup()
        Dim found As New GTicket()
        If Not FindPriceGroup(TicketCompanyCode, PriceGroupCode, priceGroup) OrElse Not FindTicket(TicketCompanyCode, Code, MinUnit, found) OrElse Not priceGroup.Sells(found) Then Return False
        Return FindTicket(TicketCompanyCode, Code, MinUnit, Ticket)
    End Function

    ''' <summary>A ticket by its code and a usage, sold by a price group of the ticket's company.</summary>
    Public Function FindTicketWithoutKeyInPG(ByVal PriceGroupCode As GBString, ByVal TicketCompanyCode As GBString, ByVal Code As GBString, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean
        Return FindTicketWithoutKeyInPG(TicketCompanyCode, PriceGroupCode, TicketCompanyCode, Code, Usage, Ticket)
    End Function

    ''' <summary>A ticket by its code and a usage, sold by a price group.</summary>
    Public Function FindTicketWithoutKeyInPG(ByVal PriceGroupCompanyCode As GBString, ByVal PriceGroupCode As GBString, ByVal TicketCompanyCode As GBString, ByVal Code As GBString, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean
        Dim priceGroup As New GPriceGroup()
        Dim found As New GTicket()
        If Not FindPriceGroup(PriceGroupCompanyCode, PriceGroupCode, priceGroup) OrElse Not FindTicketWithoutKey(TicketCompanyCode, Code, Usage, found) OrElse Not priceGroup.Sells(found) Then Return False
        Return FindTicketWithoutKey(TicketCompanyCode, Code, Usage, Ticket)
    End Function

    Public Function FindUnit(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Unit As GUnit) As Boolean
        Return FindInto(Unit, "FindUnit", "Unit " & Text(Code), "SELECT * FROM Unit WHERE CompanyCode = @p0 AND Code = @p1", Text(CompanyCode), Text(Code))
    End Function

    ''' <summary>The interval of Visual Basic's DateAdd that a unit counts in: n, h, d or m.</summary>
    Public Function UnitRefInterval(ByVal RefUnit As TRef, ByRef Interval As String) As Boolean
        Select Case RefUnit
            Case TRef.ENumberOfMinute : Interval = "n"
            Case TRef.ENumberOfHour : Interval = "h"
            Case TRef.ENumberOfDay : Interval = "d"
            Case TRef.ENumberOfMonth : Interval = "m"
            Case Else
                [Error].InitWithString("Unknown unit", EErrorLevel.EError, "GGData", "UnitRefInterval", CStr(RefUnit), "", 0, "")
                Return False
        End Select
        Return True
    End Function

    ''' <summary>The code that stands for a kind of ticket group in the Group_Type columns (table GroupType).</summary>
    Public Function GetGroupTypeCode(ByVal GroupType As EGroupTypeCode) As GBString
        Dim code As New GBString()
        Dim row As DataRow = FindRow("GGData", "GetGroupTypeCode", "Group type " & CInt(GroupType), "SELECT Code FROM GroupType WHERE GType = @p0", CInt(GroupType))
        If row IsNot Nothing Then code.SQLToVB(row("Code"))
        Return code
    End Function

    ''' <summary>
    ''' Lists the tickets of a company in table TmpAllTicket, one row per usage from MinUnit to
    ''' MaxUnit, for the lists that show every ticket.
    ''' </summary>
    Public Function ExtractAllTicket(ByVal CompanyCode As GBString) As Boolean
        If DB Is Nothing OrElse Not DB.BeginTransaction() Then Return False
        Dim ok As Boolean = Execute("GGData", "ExtractAllTicket", "DELETE FROM TmpAllTicket WHERE Ticket_CompanyCode = @p0", Text(CompanyCode))
        If ok Then ok = InsertTicketUsages("TmpAllTicket", Text(CompanyCode), Nothing, Nothing)
        DB.EndTransaction(ok)
        Return ok
    End Function

    ''' <summary>
    ''' Adds to a list table (TmpAllTicket, or TmpCDMTicket for a cash desk model when ModelCode is
    ''' given) one row per usage of each ticket of a company.
    ''' </summary>
    Friend Function InsertTicketUsages(ByVal Table As String, ByVal CompanyCode As String, ByVal ModelCompanyCode As String, ByVal ModelCode As String) As Boolean
        Dim tickets As DataTable = Query("GGData", "InsertTicketUsages", "SELECT Code, MinUnit, MaxUnit, Label FROM Ticket WHERE CompanyCode = @p0 ORDER BY Code, MinUnit", CompanyCode)
        If tickets Is Nothing Then Return False
        For Each row As DataRow In tickets.Rows
            Dim minUnit As Integer = CInt(row("MinUnit"))
            For usage As Integer = minUnit To Math.Max(minUnit, CInt(row("MaxUnit")))
                Dim ok As Boolean
                If ModelCode Is Nothing Then
                    ok = Execute("GGData", "InsertTicketUsages", "INSERT INTO " & Table & " (Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Ticket_Usage, Ticket_Label) VALUES (@p0, @p1, @p2, @p3, @p4)",
                                 CompanyCode, row("Code"), minUnit, usage, row("Label"))
                Else
                    ok = Execute("GGData", "InsertTicketUsages", "INSERT INTO " & Table & " (Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Ticket_Usage, Ticket_Label, CashDeskModel_CompanyCode, CashDeskModel_Code) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                                 CompanyCode, row("Code"), minUnit, usage, row("Label"), ModelCompanyCode, ModelCode)
                End If
                If Not ok Then Return False
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' The name of the access-control photo of a request's ticket:
    ''' &lt;company&gt;_&lt;serial number, or request code&gt;_&lt;end of validity yyyymmdd&gt;.jpg; "" when the
    ''' request names no ticket.
    ''' </summary>
    Public Function PhotoFileName(ByVal Request As GDevice.GRequest, ByVal ValidityDate As Date) As String
        Dim ticket As String = If(Request.SerialNumber.Value <> "", Request.SerialNumber.Value, Request.Code.Value)
        If ticket = "" Then Return ""
        For Each c As Char In Path.GetInvalidFileNameChars()
            ticket = ticket.Replace(c, "-"c)
        Next
        Return Request.CompanyCode.Value & "_" & ticket & "_" & GBDate.FormatDateRevDB(ValidityDate) & ".jpg"
    End Function
End Class
