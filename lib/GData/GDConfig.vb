Imports GBasic

''' <summary>
''' The configuration of the data (the one row of table Config): the season's dates, the ticket
''' numbering, the payment types that the till uses for cash and term payments and the currencies.
''' </summary>
Public Class GDConfig
    Public ReadOnly StartDate As New GBDate()
    Public ReadOnly EndDate As New GBDate()
    ''' <summary>Tickets are numbered by the control number of their cash desk.</summary>
    Public ReadOnly UseControlTicketNumber As New GBBoolean()
    ''' <summary>The French fiscal rule is in force; the sale till refuses to start under it.</summary>
    Public FrenchFiscalRule As Boolean
    Public ReadOnly CashPayment_Code As New GBString()
    Public ReadOnly TermPayment_Code As New GBString()
    Public ReadOnly MainCurrency_CompanyCode As New GBString()
    Public ReadOnly MainCurrency_Code As New GBString()
    Friend ReadOnly SecondCurrency_Code As New GBString()
    Friend ReadOnly EuroCurrency_Code As New GBString()
    Friend ReadOnly ReservedPriceGroup As New GBString()

    ''' <summary>Reads the configuration; False, with GD.Error set, when the table has no row.</summary>
    Friend Function Find() As Boolean
        Dim row As DataRow = GGData.GD.FindRow("GDConfig", "Find", "Config", "SELECT * FROM Config")
        If row Is Nothing Then Return False
        StartDate.SQLToVB(row("StartDate"))
        EndDate.SQLToVB(row("EndDate"))
        UseControlTicketNumber.SQLToVB(row("UseControlTicketNumber"))
        FrenchFiscalRule = GBasic.GBConvert.FieldValue(row("FrenchFiscalRule")) IsNot Nothing AndAlso CBool(row("FrenchFiscalRule"))
        CashPayment_Code.SQLToVB(row("CashPayment_Code"))
        TermPayment_Code.SQLToVB(row("TermPayment_Code"))
        MainCurrency_CompanyCode.SQLToVB(row("MainCurrency_CompanyCode"))
        MainCurrency_Code.SQLToVB(row("MainCurrency_Code"))
        SecondCurrency_Code.SQLToVB(row("SecondCurrency_Code"))
        EuroCurrency_Code.SQLToVB(row("EuroCurrency_Code"))
        ReservedPriceGroup.SQLToVB(row("ReservedPriceGroup"))
        Return True
    End Function

    ''' <summary>
    ''' Writes the season's dates back to table Config, inside a transaction of its own when
    ''' GCommit is True.
    ''' </summary>
    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Dim gd As GGData = GGData.GD
        If GCommit AndAlso (gd.DB Is Nothing OrElse Not gd.DB.BeginTransaction()) Then Return False
        Dim result As Boolean = gd.Execute("GDConfig", "Update", "UPDATE Config SET StartDate = @p0, EndDate = @p1", GGData.DateParameter(StartDate.Value), GGData.DateParameter(EndDate.Value))
        If GCommit Then gd.DB.EndTransaction(result)
        Return result
    End Function
End Class
