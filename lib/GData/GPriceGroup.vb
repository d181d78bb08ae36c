Imports GBasic

''' <summary>
''' A price group (table PriceGroup): the tickets it sells (all of its company's, or those of its
''' group in table GroupTicket) and their prices (table Price), which change with the periods of
''' its price calendar (tables PeriodType and Period, Calendar_Type ECTPrice).
''' </summary>
Public Class GPriceGroup
    Implements IDataRowEntity

    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    Public ReadOnly Label As New GBString()
    Public PGType As EPriceGroupType
    ''' <summary>The group of tickets it sells; none (empty) for all the tickets of its company.</summary>
    Public ReadOnly Group_Type As New GBString()
    Public ReadOnly Group_Code As New GBString()
    Public ReadOnly Calendar_CompanyCode As New GBString()
    Public ReadOnly Calendar_Code As New GBString()

    Friend Sub Load(ByVal Row As DataRow) Implements IDataRowEntity.Load
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("Code"))
        Label.SQLToVB(Row("Label"))
        PGType = CType(CInt(GBConvert.FieldValue(Row("PGType"))), EPriceGroupType)
        Group_Type.SQLToVB(Row("Group_Type"))
        Group_Code.SQLToVB(Row("Group_Code"))
        Calendar_CompanyCode.SQLToVB(Row("Calendar_CompanyCode"))
        Calendar_Code.SQLToVB(Row("Calendar_Code"))
    End Sub

    ''' <summary>True when the price group sells the ticket; False sets GD.Error.</summary>
    Friend Function Sells(ByVal Ticket As GTicket) As Boolean
        If Group_Code.Value = "" Then
            If Ticket.CompanyCode.Value = CompanyCode.Value Then Return True
        Else
            Dim rows As DataTable = GGData.GD.Query("GPriceGroup", "Sells",
                "SELECT Ticket_Code FROM GroupTicket WHERE CompanyCode = @p0 AND Group_Type = @p1 AND Group_Code = @p2 AND Ticket_CompanyCode = @p3 AND Ticket_Code = @p4 AND Ticket_MinUnit = @p5",
                CompanyCode.Value, Group_Type.Value, Group_Code.Value, Ticket.CompanyCode.Value, Ticket.Code.Value, Ticket.MinUnit)
            If rows Is Nothing Then Return False
            If rows.Rows.Count > 0 Then Return True
        End If
        GGData.GD.Error.InitWithString("Ticket " & Ticket.Code.Value & " not in price group " & Code.Value, EErrorLevel.EError, "GPriceGroup", "Sells", Ticket.Code.Value & " " & Code.Value, "", 0, "")
        Return False
    End Function

    ''' <summary>The period type of the price calendar's period that holds the date.</summary>
    Public Function FindPeriodType(ByVal PeriodDate As GBDate, ByRef PeriodType As GPeriodType) As Boolean
        Return FindPeriodType(PeriodDate, False, PeriodType)
    End Function

    ''' <summary>
    ''' The period type of the period that holds the date; with LastPeriod, when none holds it, the
    ''' one of the last period that started before it.
    ''' </summary>
    Private Function FindPeriodType(ByVal PeriodDate As GBDate, ByVal LastPeriod As Boolean, ByRef PeriodType As GPeriodType) As Boolean
        Dim day As String = GGData.DateParameter(If(PeriodDate Is Nothing, Date.MinValue, PeriodDate.Value))
        Dim sql As String = "SELECT PT.* FROM PeriodType AS PT, Period AS P WHERE P.CompanyCode = @p0 AND P.Calendar_Type = @p1 AND P.Calendar_Code = @p2" &
            " AND PT.CompanyCode = P.CompanyCode AND PT.Calendar_Type = P.Calendar_Type AND PT.Calendar_Code = P.Calendar_Code AND PT.Code = P.PeriodType_Code AND P.StartDate <= @p3"
        Dim rows As DataTable = GGData.GD.Query("GPriceGroup", "FindPeriodType", sql & " AND P.EndDate >= @p3 ORDER BY P.StartDate DESC", Calendar_CompanyCode.Value, CInt(ECalendarType.ECTPrice), Calendar_Code.Value, day)
        If rows IsNot Nothing AndAlso rows.Rows.Count = 0 AndAlso LastPeriod Then
            rows = GGData.GD.Query("GPriceGroup", "FindPeriodType", sql & " ORDER BY P.StartDate DESC", Calendar_CompanyCode.Value, CInt(ECalendarType.ECTPrice), Calendar_Code.Value, day)
        End If
        If rows Is Nothing Then Return False
        If rows.Rows.Count = 0 Then
            GGData.GD.Error.InitWithString("No period of price group " & Code.Value & " on " & If(PeriodDate Is Nothing, "", PeriodDate.DateFormatString), EErrorLevel.EError, "GPriceGroup", "FindPeriodType", Code.Value, "", 0, "")
            Return False
        End If
        If PeriodType Is Nothing Then PeriodType = New GPeriodType()
        PeriodType.Load(rows.Rows(0))
        Return True
    End Function

    ''' <summary>The price row of a ticket for the period of a date, in a currency.</summary>
    Private Function FindTicketPrice(ByVal Ticket As GTicket, ByVal Usage As Short, ByVal CurrencyCode As GBString, ByVal PriceDate As GBDate, ByVal LastPeriod As Boolean, ByRef Price As GPrice) As Boolean
        Dim periodType As New GPeriodType()
        If Not FindPeriodType(PriceDate, LastPeriod, periodType) Then Return False
        Price = New GPrice()
        Return GGData.GD.FindPriceOfUsage(CompanyCode, Code, Ticket.CompanyCode, Ticket.Code, Ticket.MinUnit, Usage, periodType.CompanyCode, periodType.Calendar_Code, periodType.Calendar_Type, periodType.Code, Nothing, CurrencyCode, Price)
    End Function

    ''' <summary>
    ''' The price of a ticket sold for a usage on a date, in a currency, less its discount rate
    ''' when it has one. With LastPeriod, a date after the last period takes the price of that
    ''' period. False, with GD.Error set, when the price group has no price for it.
    ''' </summary>
    Public Function FindPriceWithDate(ByVal Ticket As GTicket, ByVal Usage As Short, ByVal CurrencyCode As GBString, ByVal PriceDate As GBDate, ByRef Price As GBDouble, Optional ByVal LastPeriod As Boolean = False) As Boolean
        If Price Is Nothing Then Price = New GBDouble()
        Dim ticketPrice As GPrice = Nothing
        If Not FindTicketPrice(Ticket, Usage, CurrencyCode, PriceDate, LastPeriod, ticketPrice) Then Return False
        Price.Value = ticketPrice.DiscountedPrice(CurrencyCode)
        Return True
    End Function

    ''' <summary>The price of a ticket (as FindPriceWithDate) and, in PriceLinkTicket, that of its mandatory link tickets.</summary>
    Public Function FindPriceWithDateWithLinkTicket(ByVal Ticket As GTicket, ByVal Usage As Short, ByVal CurrencyCode As GBString, ByVal PriceDate As GBDate, ByRef Price As GBDouble, ByRef PriceLinkTicket As GBDouble) As Boolean
        Return FindPriceWithLinks(Ticket, Usage, CurrencyCode, PriceDate, True, Price, PriceLinkTicket)
    End Function

    ''' <summary>The same prices before any discount rate.</summary>
    Public Function FindPriceWithDateWithLinkTicketWithoutDiscount(ByVal Ticket As GTicket, ByVal Usage As Short, ByVal CurrencyCode As GBString, ByVal PriceDate As GBDate, ByRef Price As GBDouble, ByRef PriceLinkTicket As GBDouble) As Boolean
        Return FindPriceWithLinks(Ticket, Usage, CurrencyCode, PriceDate, False, Price, PriceLinkTicket)
    End Function

    ''' <summary>
    ''' The price of a ticket and the sum of its mandatory links: each link counts its quantity
    ''' times its price, for the main usage when the link ticket allows it (else for its MinUnit,
    ''' that many times more); a great good and a link without a price count nothing.
    ''' </summary>
    Private Function FindPriceWithLinks(ByVal Ticket As GTicket, ByVal Usage As Short, ByVal CurrencyCode As GBString, ByVal PriceDate As GBDate, ByVal WithDiscount As Boolean, ByRef Price As GBDouble, ByRef PriceLinkTicket As GBDouble) As Boolean
        If Price Is Nothing Then Price = New GBDouble()
        If PriceLinkTicket Is Nothing Then PriceLinkTicket = New GBDouble()
        PriceLinkTicket.Value = 0
        Dim ticketPrice As GPrice = Nothing
        If Not FindTicketPrice(Ticket, Usage, CurrencyCode, PriceDate, False, ticketPrice) Then Return False
        Price.Value = If(WithDiscount, ticketPrice.DiscountedPrice(CurrencyCode), ticketPrice.Price)

        Dim link As New GTicket()
        Dim linkType As ELinkTicketType = ELinkTicketType.eLinkMandatory
        Dim optional_ As GBBoolean = Nothing, greatGood As GBBoolean = Nothing, mandatory As GBBoolean = Nothing
        Dim printedApart As GBBoolean = Nothing, moreInfo As GBBoolean = Nothing
        Dim quantity As Short
        Dim found As Boolean = Ticket.FindFirstLinkTicketInPG(Me, link, linkType, optional_, greatGood, mandatory, quantity, printedApart, moreInfo)
        Do While found
            If Not greatGood.Value Then
                Dim linkUsage As Short = Usage
                Dim count As Double = quantity
                If Usage > link.MaxUnit Then
                    linkUsage = link.MinUnit
                    count = quantity * CDbl(Usage)
                End If
                Dim linkPrice As GPrice = Nothing
                If FindTicketPrice(link, linkUsage, CurrencyCode, PriceDate, False, linkPrice) Then
                    PriceLinkTicket.Value += count * If(WithDiscount, linkPrice.DiscountedPrice(CurrencyCode), linkPrice.Price)
                End If
            End If
            found = Ticket.FindNextLinkTicketInPG(link, linkType, optional_, greatGood, mandatory, quantity, printedApart, moreInfo)
        Loop
        Return True
    End Function
End Class

''' <summary>A price of a ticket in a price group for a period type (table Price).</summary>
Public Class GPrice
    ''' <summary>The discount rate of the price, a percentage; 0 when it has none.</summary>
    Public ReadOnly DiscountPrice As New GBDouble()
    Friend Price As Double
    Friend HasDiscount As Boolean

    Friend Sub Load(ByVal Row As DataRow)
        Price = CDbl(If(GBConvert.FieldValue(Row("Price")), 0.0))
        HasDiscount = GBConvert.FieldValue(Row("DiscountPrice")) IsNot Nothing
        DiscountPrice.SQLToVB(Row("DiscountPrice"))
    End Sub

    ''' <summary>The price less its discount rate, rounded as the main currency rounds sales when it is in that currency.</summary>
    Friend Function DiscountedPrice(ByVal CurrencyCode As GBString) As Double
        If Not HasDiscount Then Return Price
        Dim value As Double = Price - Price * DiscountPrice.Value / 100
        Dim main As GCurrency = GGData.GD.MainCurrency
        If main IsNot Nothing AndAlso main.Code.Value = GGData.Text(CurrencyCode) Then value = main.CalculateBusinessAmount(value, ERoundMode.ERMNearest)
        Return value
    End Function
End Class

''' <summary>A period type of a calendar (table PeriodType): the kind of its periods, such as high season.</summary>
Public Class GPeriodType
    Public ReadOnly CompanyCode As New GBString()
    Public Calendar_Type As ECalendarType
    Public ReadOnly Calendar_Code As New GBString()
    Public ReadOnly Code As New GBString()

    Friend Sub Load(ByVal Row As DataRow)
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Calendar_Type = CType(CInt(GBConvert.FieldValue(Row("Calendar_Type"))), ECalendarType)
        Calendar_Code.SQLToVB(Row("Calendar_Code"))
        Code.SQLToVB(Row("Code"))
    End Sub
End Class

''' <summary>A calendar (table Calendar) and the period type whose prices apply when it is in force.</summary>
Public Class GCalendar
    Implements IDataRowEntity

    Public ReadOnly Code As New GBString()
    Public [CType] As ECalendarType
    Public ReadOnly PeriodType_Code As New GBString()

    Friend Sub Load(ByVal Row As DataRow) Implements IDataRowEntity.Load
        Code.SQLToVB(Row("Code"))
        [CType] = CType(CInt(GBConvert.FieldValue(Row("CType"))), ECalendarType)
        PeriodType_Code.SQLToVB(Row("PeriodType_Code"))
    End Sub
End Class

''' <summary>A type of customer (table CustomerType); the second letter of a ticket code tells it.</summary>
Public Class GCustomerType
    Implements IDataRowEntity

    Public ReadOnly Label As New GBString()

    Friend Sub Load(ByVal Row As DataRow) Implements IDataRowEntity.Load
        Label.SQLToVB(Row("Label"))
    End Sub
End Class

''' <summary>A group of tickets (its tickets are in table GroupTicket), such as the group an invoice covers.</summary>
Public Class GGroup
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly GroupType_Code As New GBString()
    Public ReadOnly Code As New GBString()
End Class
