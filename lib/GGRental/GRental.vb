Imports GBasic

''' <summary>
''' The rental of an article to a client (table Rental of the rental server; RentalHisto once it is
''' closed): the article, the badge it is written on, the ticket and package price group it is
''' priced with, its dates and prices. The estimate is the price for the days planned, paid at the
''' rental or not (EstimatePayed); the real price is the price for the days the article was out,
''' calculated when it comes back (Calculate) and paid then or later (RealPayed). An article can be
''' exchanged for another: the rental goes on with the new article (OldExchangeCode), the old one
''' ends with nothing more to pay (NewExchangeCode).
''' </summary>
Public Class GRental
    Friend InternalRef As String = ""
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly ClientCode As New GBString()
    Public ReadOnly BadgeNumber As New GBString()
    Public ReadOnly articleCode As New GBString()
    Public ReadOnly TicketCode As New GBString()
    Public ReadOnly TicketMinunit As New GBInteger()
    Friend ReadOnly TicketLabel As New GBString()
    Public ReadOnly PackagePriceGroup As New GBString()
    Public ReadOnly startDate As New GBDate()
    Public ReadOnly EstimateEndDate As New GBDate()
    Public ReadOnly RealEndDate As New GBDate()
    Public ReadOnly EstimatePrice As New GBDouble()
    Public ReadOnly realPrice As New GBDouble()
    Public ReadOnly EstimatePayed As New GBBoolean()
    Friend ReadOnly RealPayed As New GBBoolean()
    ''' <summary>The real price is calculated.</summary>
    Public ReadOnly Calculate As New GBBoolean()
    Public State As ERentState
    Friend ReadOnly OldExchangeCode As New GBString()
    Friend ReadOnly NewExchangeCode As New GBString()
    ''' <summary>The rental is already saved and written on the badge.</summary>
    Public IsOnBadge As Boolean
    ''' <summary>For an exchanged rental: the rental of the new article, which goes on.</summary>
    Friend Replacement As GRental

    Private Shared ReadOnly Property GRent() As GGRent
        Get
            Return New GRentGlobal().GRent
        End Get
    End Property

    Private Const Columns As String = "InternalRef, CompanyCode, ClientCode, BadgeNumber, ArticleCode, TicketCode, TicketMinUnit, TicketLabel, PackagePriceGroup, StartDate, EstimateEndDate," &
        " RealEndDate, EstimatePrice, RealPrice, EstimatePayed, RealPayed, Calculate, State, OldExchangeCode, NewExchangeCode, CashDeskCode, CashDeskModelCode, UserCode"

    Friend Sub Load(ByVal Row As DataRow)
        InternalRef = GBString.ConvertFromSQL(Row("InternalRef"))
        CompanyCode.SQLToVB(Row("CompanyCode"))
        ClientCode.SQLToVB(Row("ClientCode"))
        BadgeNumber.SQLToVB(Row("BadgeNumber"))
        articleCode.SQLToVB(Row("ArticleCode"))
        TicketCode.SQLToVB(Row("TicketCode"))
        TicketMinunit.Value = CInt(If(GBConvert.FieldValue(Row("TicketMinUnit")), 0))
        TicketLabel.SQLToVB(Row("TicketLabel"))
        PackagePriceGroup.SQLToVB(Row("PackagePriceGroup"))
        startDate.SQLToVB(Row("StartDate"))
        EstimateEndDate.SQLToVB(Row("EstimateEndDate"))
        RealEndDate.SQLToVB(Row("RealEndDate"))
        EstimatePrice.SQLToVB(Row("EstimatePrice"))
        realPrice.SQLToVB(Row("RealPrice"))
        EstimatePayed.SQLToVB(Row("EstimatePayed"))
        RealPayed.SQLToVB(Row("RealPayed"))
        Calculate.SQLToVB(Row("Calculate"))
        State = CType(CInt(If(GBConvert.FieldValue(Row("State")), 0)), ERentState)
        OldExchangeCode.SQLToVB(Row("OldExchangeCode"))
        NewExchangeCode.SQLToVB(Row("NewExchangeCode"))
        IsOnBadge = True
    End Sub

    Private Shared Function DateValue(ByVal Value As GBDate) As Object
        Return If(Value.DateIsNull, CObj(DBNull.Value), Value.Value.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture))
    End Function

    Private Shared Function CodeValue(ByVal Value As GBString) As Object
        Return If(Value.Value = "", CObj(DBNull.Value), Value.Value)
    End Function

    Private Function Values() As Object()
        Dim cashierCode As String = If(GRent.Cashier Is Nothing, "", GRent.Cashier.Code.Value)
        Return {InternalRef, CompanyCode.Value, ClientCode.Value, BadgeNumber.Value, articleCode.Value, TicketCode.Value, TicketMinunit.Value, TicketLabel.Value, PackagePriceGroup.Value,
            DateValue(startDate), DateValue(EstimateEndDate), DateValue(RealEndDate), EstimatePrice.Value, realPrice.Value, EstimatePayed.Value, RealPayed.Value, Calculate.Value,
            CInt(State), CodeValue(OldExchangeCode), CodeValue(NewExchangeCode), GRent.CashdeskCode.Value, GRent.CashdeskModelCode.Value, cashierCode}
    End Function

    Private Function Insert() As Boolean
        If InternalRef = "" Then InternalRef = GGRent.GB.InternalRef
        Return GRent.Execute("GRental", "AddNew", "INSERT INTO Rental (" & Columns & ") VALUES (" & String.Join(", ", Enumerable.Range(0, 23).Select(Function(i) "@p" & i)) & ")", Values())
    End Function

    Private Function Update() As Boolean
        Return GRent.Execute("GRental", "Update", "UPDATE Rental SET " & String.Join(", ", Columns.Split(","c).Skip(1).Select(Function(c, i) c.Trim() & " = @p" & (i + 1))) & " WHERE InternalRef = @p0", Values())
    End Function

    ''' <summary>Moves the rental, closed and paid, from Rental to RentalHisto.</summary>
    Private Function Close() As Boolean
        Return GRent.Execute("GRental", "Close", "INSERT INTO RentalHisto SELECT * FROM Rental WHERE InternalRef = @p0", InternalRef) AndAlso
            GRent.Execute("GRental", "Close", "DELETE FROM Rental WHERE InternalRef = @p0", InternalRef)
    End Function

    ''' <summary>
    ''' Saves a new rental, out on its badge, and the guarantee that the client left with the
    ''' rentals, if any (GGRent.Guarantee, saved once). With GCommit the rental server's writes are
    ''' kept or undone together; without, they belong to the transaction the caller began.
    ''' </summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        State = ERentState.ERSBadge
        Return GRent.Write(GCommit, Function()
                                        If Not Insert() Then Return False
                                        IsOnBadge = True
                                        Return GRent.SaveGuarantee(CompanyCode, ClientCode)
                                    End Function)
    End Function

    ''' <summary>
    ''' Gives the article back today: the real price is calculated for the days it was out. The
    ''' estimate counts as what was paid of it (0 when it was not paid at the rental), so that the
    ''' sale screen books realPrice less EstimatePrice. WithPayment tells that the real price is
    ''' paid now: the rental is then closed (RentalHisto); otherwise it waits for its payment. The
    ''' client's guarantee is handed back with his last article.
    ''' </summary>
    Public Function ReturnArticle(ByVal WithPayment As GBBoolean, ByVal GCommit As Boolean) As Boolean
        RealEndDate.Value = Now
        If Not CalculateRealPrice() Then Return False
        If Not EstimatePayed.Value Then EstimatePrice.Value = 0
        State = ERentState.ERSReturned
        RealPayed.Value = WithPayment.Value
        Return GRent.Write(GCommit, Function() Update() AndAlso (Not RealPayed.Value OrElse Close()) AndAlso GRent.ReleaseGuarantee(CompanyCode, ClientCode))
    End Function

    ''' <summary>
    ''' Exchanges the article, out on the badge, for another: its rental ends now with nothing
    ''' more to pay by itself (its real price, calculated, is what was paid of its estimate), and
    ''' goes on with the new article from the same start with the same estimate (Replacement).
    ''' Nothing is saved until TerminateExchange.
    ''' </summary>
    Friend Sub Exchange(ByVal NewArticleCode As String)
        Replacement = New GRental()
        For Each pair In {(Replacement.CompanyCode, CompanyCode), (Replacement.ClientCode, ClientCode), (Replacement.BadgeNumber, BadgeNumber), (Replacement.TicketCode, TicketCode),
                          (Replacement.TicketLabel, TicketLabel), (Replacement.PackagePriceGroup, PackagePriceGroup)}
            pair.Item1.Value = pair.Item2.Value
        Next
        Replacement.articleCode.Value = NewArticleCode
        Replacement.TicketMinunit.Value = TicketMinunit.Value
        Replacement.startDate.Value = startDate.Value
        Replacement.EstimateEndDate.Value = EstimateEndDate.Value
        Replacement.EstimatePrice.Value = EstimatePrice.Value
        Replacement.EstimatePayed.Value = EstimatePayed.Value
        Replacement.OldExchangeCode.Value = articleCode.Value
        Replacement.State = ERentState.ERSBadge
        NewExchangeCode.Value = NewArticleCode
        RealEndDate.Value = Now
        realPrice.Value = If(EstimatePayed.Value, EstimatePrice.Value, 0)
        Calculate.Value = True
        State = ERentState.ERSExchanged
    End Sub

    ''' <summary>Undoes Exchange: the article stays out on the badge.</summary>
    Friend Sub CancelExchange()
        Replacement = Nothing
        NewExchangeCode.Value = ""
        RealEndDate.SetDateNull()
        realPrice.Value = 0
        Calculate.Value = False
        State = ERentState.ERSBadge
    End Sub

    ''' <summary>
    ''' Saves an exchange (see Exchange): the rental of the old article ends, that of the new
    ''' article starts. The estimate counts as what was paid of it, so that the sale screen books
    ''' nothing for the old article. WithPayment closes the old rental (RealPayed); the sale screen
    ''' then moves it to RentalHisto.
    ''' </summary>
    Public Function TerminateExchange(ByVal WithPayment As GBBoolean, ByVal GCommit As Boolean) As Boolean
        If Replacement Is Nothing OrElse Not Calculate.Value Then Return GRent.Fail("GRental", "TerminateExchange", "The article is not exchanged", articleCode.Value)
        If Not EstimatePayed.Value Then EstimatePrice.Value = 0
        RealPayed.Value = WithPayment.Value
        Return GRent.Write(GCommit, Function()
                                        If Not Update() OrElse Not Replacement.Insert() Then Return False
                                        Replacement.IsOnBadge = True
                                        Return True
                                    End Function)
    End Function

    ''' <summary>
    ''' Takes the payment of an article given back earlier and not paid then: the rental is closed
    ''' (RentalHisto). Its estimate counts as what was paid of it, as for ReturnArticle.
    ''' </summary>
    Public Function PaymentArticle(ByVal GCommit As Boolean) As Boolean
        If Not EstimatePayed.Value Then EstimatePrice.Value = 0
        RealPayed.Value = True
        Return GRent.Write(GCommit, Function() Update() AndAlso Close())
    End Function

    ''' <summary>
    ''' The price of the rental up to EndDate: the usage is the number of days from its start to
    ''' EndDate, counting both, and the price that of the ticket holding that usage in the package
    ''' price group, at the start date. Ticket gets that ticket.
    ''' </summary>
    Friend Function FindPrice(ByVal EndDate As GBDate, ByRef Price As GBDouble, ByRef Ticket As GData.GTicket) As Boolean
        Dim gd As GData.GGData = New GData.GDGlobal().GD
        Dim days As Short = CShort(Math.Min(Math.Max(1, (EndDate.Value.Date - startDate.Value.Date).Days + 1), Short.MaxValue))
        Dim priceGroup As New GData.GPriceGroup()
        Ticket = New GData.GTicket()
        If Not gd.FindPriceGroup(CompanyCode, PackagePriceGroup, priceGroup) Then Return GRent.Fail("GRental", "FindPrice", gd.Error.message.Message, PackagePriceGroup.Value)
        If Not gd.FindTicketWithoutKeyInPG(CompanyCode, PackagePriceGroup, CompanyCode, TicketCode, days, Ticket) Then
            Return GRent.Fail("GRental", "FindPrice", "No ticket " & TicketCode.Value & " for " & days & " days in the price group " & PackagePriceGroup.Value, articleCode.Value)
        End If
        If Not priceGroup.FindPriceWithDate(Ticket, days, gd.MainCurrency.Code, startDate, Price, True) Then Return GRent.Fail("GRental", "FindPrice", gd.Error.message.Message, TicketCode.Value)
        Return True
    End Function

    ''' <summary>
    ''' Calculates the estimate of a new rental, for the days up to its estimated end; the rental
    ''' takes the ticket's minimum unit and label.
    ''' </summary>
    Friend Function CalculateEstimate() As Boolean
        Dim price As New GBDouble()
        Dim ticket As GData.GTicket = Nothing
        If Not FindPrice(EstimateEndDate, price, ticket) Then Return False
        EstimatePrice.Value = price.Value
        TicketMinunit.Value = ticket.MinUnit
        TicketLabel.Value = ticket.Label.Value
        Return True
    End Function

    ''' <summary>Calculates the real price of the rental, for the days up to its real end.</summary>
    Private Function CalculateRealPrice() As Boolean
        Dim price As New GBDouble()
        Dim ticket As GData.GTicket = Nothing
        If Not FindPrice(RealEndDate, price, ticket) Then Return False
        realPrice.Value = price.Value
        Calculate.Value = True
        Return True
    End Function

    ''' <summary>How the badge keeps the rental: article, ticket, start and estimated end.</summary>
    Friend Function BadgeData() As String
        Return articleCode.Value & ";" & TicketCode.Value & ";" & startDate.Value.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture) &
            ";" & EstimateEndDate.Value.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
    End Function
End Class

''' <summary>Rentals, numbered from 1.</summary>
Public Class GCollectionGRental
    Inherits GGenericCollection(Of GRental)
End Class

''' <summary>
''' A guarantee that a client left for his rentals (table Guarantee): a payment of a type, such as
''' a cheque or an identity card, for an amount, handed back with his last article.
''' </summary>
Public Class GGuarantee
    Public ReadOnly PaymentTypeCode As New GBString()
    Public ReadOnly Amount As New GBDouble()

    Friend Sub Load(ByVal Row As DataRow)
        PaymentTypeCode.SQLToVB(Row("PaymentTypeCode"))
        Amount.SQLToVB(Row("Amount"))
    End Sub
End Class

''' <summary>Guarantees, numbered from 1.</summary>
Public Class GCollectionGGuarantee
    Inherits GGenericCollection(Of GGuarantee)
End Class
