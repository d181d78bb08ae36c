Imports GBasic

''' <summary>
''' A stock (table Stock): the articles of one kind kept in one place. Its Quantity column is the
''' sum of its flows.
''' </summary>
Public Class GStock
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()

    Friend Sub Load(ByVal Row As DataRow)
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("Code"))
    End Sub

    ''' <summary>
    ''' Writes a flow of the stock (table Flow; the flow's Stock_CompanyCode and Stock_Code become
    ''' the stock's) and adds its quantity to the stock. With GCommit the
    ''' two are kept or undone together; without, they belong to the transaction the caller began
    ''' (GGStock.BeginTransaction).
    ''' </summary>
    Public Function AddNewFlow(ByVal Flow As GFlow, ByVal GCommit As Boolean) As Boolean
        Flow.Stock_CompanyCode.Value = CompanyCode.Value
        Flow.Stock_Code.Value = Code.Value
        If GCommit AndAlso Not GGStock.BeginTransaction() Then Return False
        Dim result As Boolean = GGStock.Execute("AddNewFlow",
            "INSERT INTO Flow (InternalRef, CompanyCode, Stock_CompanyCode, Stock_Code, Type, Quantity, InsertDate, InsertUserCode, InsertCashDeskCompanyCode," &
            " InsertCashDeskCode, InsertCashDeskModelCompanyCode, InsertCashDeskModelCode, InsertCompanyCode) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12)",
            Flow.InternalRef, Flow.CompanyCode.Value, Flow.Stock_CompanyCode.Value, Flow.Stock_Code.Value, CInt(Flow.Type), Flow.Quantity, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture),
            Flow.InsertUserCode.Value, Flow.InsertCashDeskCompanyCode.Value, Flow.InsertCashDeskCode.Value, Flow.InsertCashDeskModelCompanyCode.Value,
            Flow.InsertCashDeskModelCode.Value, Flow.InsertCompanyCode.Value)
        If result Then result = GGStock.Execute("AddNewFlow", "UPDATE Stock SET Quantity = Quantity + @p0 WHERE CompanyCode = @p1 AND Code = @p2", Flow.Quantity, CompanyCode.Value, Code.Value)
        If GCommit Then GGStock.EndTransaction(result)
        Return result
    End Function
End Class

''' <summary>Stocks keyed by the ticket that takes articles out of them (its code followed by its minimum unit).</summary>
Public Class GCollectionGStock
    Inherits GGenericCollection(Of GStock)
End Class

''' <summary>
''' What a ticket takes out of a stock (table ArticleTicket): Quantity articles of an article for
''' each ticket sold.
''' </summary>
Public Class GArticleTicket
    Friend CompanyCode As String = ""
    Friend ArticleCode As String = ""
    Friend TicketCode As String = ""
    Friend TicketMinUnit As Integer
    Private m_Quantity As Double

    Friend Sub Load(ByVal Row As DataRow)
        CompanyCode = GBString.ConvertFromSQL(Row("CompanyCode"))
        ArticleCode = GBString.ConvertFromSQL(Row("Article_Code"))
        TicketCode = GBString.ConvertFromSQL(Row("Ticket_Code"))
        TicketMinUnit = CInt(If(GBConvert.FieldValue(Row("Ticket_MinUnit")), 0))
        m_Quantity = CDbl(If(GBConvert.FieldValue(Row("Quantity")), 0))
    End Sub

    ''' <summary>The articles that a number of tickets take, rounded to a whole number: 3 tickets of 2 articles give 6.</summary>
    Public Function GetSaleFlowQuantity(ByVal TicketQuantity As Integer) As Integer
        Return CInt(Math.Round(TicketQuantity * m_Quantity, MidpointRounding.AwayFromZero))
    End Function
End Class

''' <summary>Who sells from a stock: a company, a point of sale, a cash desk and a cashier.</summary>
Public Class GOwner
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly CashDeskModelCompanyCode As New GBString()
    Public ReadOnly CashDeskModelCode As New GBString()
    Public ReadOnly CashDeskCompanyCode As New GBString()
    Public ReadOnly CashDeskCode As New GBString()
    Public ReadOnly UserCode As New GBString()

    Public Sub New(ByVal CompanyCode As GBString, ByVal CashDeskModelCompanyCode As GBString, ByVal CashDeskModelCode As GBString, ByVal CashDeskCompanyCode As GBString, ByVal CashDeskCode As GBString, ByVal UserCode As GBString)
        Me.CompanyCode.Value = CompanyCode.Value
        Me.CashDeskModelCompanyCode.Value = CashDeskModelCompanyCode.Value
        Me.CashDeskModelCode.Value = CashDeskModelCode.Value
        Me.CashDeskCompanyCode.Value = CashDeskCompanyCode.Value
        Me.CashDeskCode.Value = CashDeskCode.Value
        Me.UserCode.Value = UserCode.Value
    End Sub
End Class

''' <summary>A flow in or out of a stock (table Flow), and who made it.</summary>
Public Class GFlow
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Stock_CompanyCode As New GBString()
    Public ReadOnly Stock_Code As New GBString()
    Public Type As EFlowType
    ''' <summary>The articles moved: negative out of the stock, positive into it.</summary>
    Public Quantity As Integer
    Public InternalRef As String = ""
    Public ReadOnly InsertUserCode As New GBString()
    Public ReadOnly InsertCashDeskCode As New GBString()
    Public ReadOnly InsertCashDeskCompanyCode As New GBString()
    Public ReadOnly InsertCashDeskModelCode As New GBString()
    Public ReadOnly InsertCashDeskModelCompanyCode As New GBString()
    Public ReadOnly InsertCompanyCode As New GBString()
End Class
