Imports GBasic

''' <summary>
''' An order of a client (table ClientOrder): tickets booked ahead (its lines, table SOOrder, with
''' their extra information, table SMIOrder), paid on the client's account. WorkTable tells where
''' it stands: waiting to be printed, printed, or cancelled; its lines and their information stand
''' with it.
''' </summary>
Public Class GOrder
    Public WorkTable As EOrderWorkTable
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    ''' <summary>The client who ordered (of the order's company).</summary>
    Public ReadOnly Client_Code As New GBString()
    ''' <summary>The contract customer the order is made under; "" when none.</summary>
    Public ReadOnly ContractCustomer_CompanyCode As New GBString()
    Public ReadOnly ContractCustomer_Code As New GBString()
    Public ReadOnly Voucher As New GBString()
    Public ReadOnly OrderDate As New GBDate()
    Public ReadOnly TotalAmount As New GBDouble()

    Private m_Lines As Queue(Of DataRow)

    Friend Sub Load(ByVal Row As DataRow)
        WorkTable = CType(CInt(GBConvert.FieldNumber(Row("WorkTable"))), EOrderWorkTable)
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("Code"))
        Client_Code.SQLToVB(Row("Client_Code"))
        ContractCustomer_CompanyCode.SQLToVB(Row("ContractCustomer_CompanyCode"))
        ContractCustomer_Code.SQLToVB(Row("ContractCustomer_Code"))
        Voucher.SQLToVB(Row("Voucher"))
        OrderDate.SQLToVB(Row("OrderDate"))
        TotalAmount.SQLToVB(Row("TotalAmount"))
    End Sub

    ''' <summary>Reads the order of a company with a code, in a work table; False, with GGC.Error set, when it is not there.</summary>
    Public Function Find(ByVal WorkTable As EOrderWorkTable, ByVal CompanyCode As GBString, ByVal Code As GBString) As Boolean
        Dim row As DataRow = GGGCLient.GGC.FindRow("GOrder", "Find", "Order " & GGGCLient.Text(Code), "SELECT * FROM ClientOrder WHERE CompanyCode = @p0 AND Code = @p1 AND WorkTable = @p2", GGGCLient.Text(CompanyCode), GGGCLient.Text(Code), CInt(WorkTable))
        If row Is Nothing Then Return False
        Load(row)
        Return True
    End Function

    ''' <summary>Writes the order's client, contract customer, voucher and total back, inside a transaction of its own when GCommit is True.</summary>
    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Dim ggc As GGGCLient = GGGCLient.GGC
        Return ggc.Write(GCommit, Function() ggc.Execute("GOrder", "Update", "UPDATE ClientOrder SET Client_Code = @p2, ContractCustomer_CompanyCode = @p3, ContractCustomer_Code = @p4, Voucher = @p5, TotalAmount = @p6 WHERE CompanyCode = @p0 AND Code = @p1",
            CompanyCode.Value, Code.Value, Client_Code.Value, ContractCustomer_CompanyCode.Value, ContractCustomer_Code.Value, Voucher.Value, TotalAmount.Value))
    End Function

    ''' <summary>Moves the order, its lines and their information to another work table, inside a transaction of its own when GCommit is True.</summary>
    Public Function Transfer(ByVal NewWorkTable As EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim ggc As GGGCLient = GGGCLient.GGC
        Dim result As Boolean = ggc.Write(GCommit, Function()
                                                       Return ggc.Execute("GOrder", "Transfer", "UPDATE ClientOrder SET WorkTable = @p2 WHERE CompanyCode = @p0 AND Code = @p1", CompanyCode.Value, Code.Value, CInt(NewWorkTable)) AndAlso
                                                           ggc.Execute("GOrder", "Transfer", "UPDATE SOOrder SET WorkTable = @p2 WHERE OrderCompanyCode = @p0 AND Order_Code = @p1", CompanyCode.Value, Code.Value, CInt(NewWorkTable)) AndAlso
                                                           ggc.Execute("GOrder", "Transfer", "UPDATE SMIOrder SET WorkTable = @p2 WHERE CompanyCode = @p0 AND Order_Code = @p1", CompanyCode.Value, Code.Value, CInt(NewWorkTable))
                                                   End Function)
        If result Then WorkTable = NewWorkTable
        Return result
    End Function

    ''' <summary>Deletes all the lines of the order and their information, inside a transaction of its own when GCommit is True.</summary>
    Public Function DeleteAllSOOrder(ByVal GCommit As Boolean) As Boolean
        Dim ggc As GGGCLient = GGGCLient.GGC
        Return ggc.Write(GCommit, Function() ggc.Execute("GOrder", "DeleteAllSOOrder", "DELETE FROM SMIOrder WHERE CompanyCode = @p0 AND Order_Code = @p1", CompanyCode.Value, Code.Value) AndAlso
                                      ggc.Execute("GOrder", "DeleteAllSOOrder", "DELETE FROM SOOrder WHERE OrderCompanyCode = @p0 AND Order_Code = @p1", CompanyCode.Value, Code.Value))
    End Function

    ''' <summary>The first line of the order, in the order of the lines (InsertNum); FindNextSOOrder gives the next ones.</summary>
    Public Function FindFirstSOOrder(ByRef SOOrder As GSOOrder) As Boolean
        Dim rows As DataTable = GGGCLient.GGC.Query("GOrder", "FindFirstSOOrder", "SELECT * FROM SOOrder WHERE OrderCompanyCode = @p0 AND Order_Code = @p1 ORDER BY InsertNum", CompanyCode.Value, Code.Value)
        m_Lines = If(rows Is Nothing, Nothing, New Queue(Of DataRow)(rows.Rows.Cast(Of DataRow)()))
        Return FindNextSOOrder(SOOrder)
    End Function

    ''' <summary>The next line of FindFirstSOOrder (a new object each time); False after the last.</summary>
    Public Function FindNextSOOrder(ByRef SOOrder As GSOOrder) As Boolean
        If m_Lines Is Nothing OrElse m_Lines.Count = 0 Then Return False
        SOOrder = New GSOOrder()
        SOOrder.Load(m_Lines.Dequeue())
        Return True
    End Function
End Class

''' <summary>
''' A line of an order (table SOOrder): a ticket booked, as the sale line it becomes. InternalRef
''' keys it within its order; a link line (deposit, link ticket) names its main line in
''' MainInternalRef (0 for a main line). InsertNum keeps the lines in order.
''' </summary>
Public Class GSOOrder
    Public WorkTable As EOrderWorkTable
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly OrderCompanyCode As New GBString()
    Public ReadOnly Order_Code As New GBString()
    Public InternalRef As Double
    Public MainInternalRef As Double
    Public InsertNum As Short
    ''' <summary>The cash session that last sold or printed the line.</summary>
    Public ReadOnly SCashState_InternalRef As New GBString()
    Public ReadOnly TicketCompanyCode As New GBString()
    Public ReadOnly TicketCode As New GBString()
    Public TicketMinUnit As Short
    Public TicketUsage As Short
    Public ReadOnly TicketLabel As New GBString()
    Public Quantity As Short
    Public LinkQuantity As Short
    Public NumberOfUnit As Short
    Public ReadOnly MainCurrencyCode As New GBString()
    Public ReadOnly TicketPrice As New GBDouble()
    Public ReadOnly Amount As New GBDouble()
    Public ReadOnly TaxRate As New GBDouble()
    Public ReadOnly PriceGroupCode As New GBString()
    Public ReadOnly ClientCompanyCode As New GBString()
    Public ReadOnly Client_Code As New GBString()
    Public ReadOnly StartValidityDate As New GBDate()
    Public ReadOnly EndValidityDate As New GBDate()
    Public NumFirstTicket As Integer
    Public NumControlTicket As Integer
    ''' <summary>-2 never printed, then the number of units printed.</summary>
    Public RealNumberOfPrinted As Short = -2
    Public ReadOnly Deposit As New GBBoolean()

    Private m_Infos As Queue(Of DataRow)

    Private Const Columns As String = "WorkTable, CompanyCode, OrderCompanyCode, Order_Code, InternalRef, MainInternalRef, InsertNum, SCashState_InternalRef, TicketCompanyCode, TicketCode, TicketMinUnit, TicketUsage, TicketLabel, Quantity, LinkQuantity, NumberOfUnit, MainCurrencyCode, TicketPrice, Amount, TaxRate, PriceGroupCode, ClientCompanyCode, Client_Code, StartValidityDate, EndValidityDate, NumFirstTicket, NumControlTicket, RealNumberOfPrinted, Deposit"

    Friend Sub Load(ByVal Row As DataRow)
        WorkTable = CType(CInt(GBConvert.FieldNumber(Row("WorkTable"))), EOrderWorkTable)
        CompanyCode.SQLToVB(Row("CompanyCode"))
        OrderCompanyCode.SQLToVB(Row("OrderCompanyCode"))
        Order_Code.SQLToVB(Row("Order_Code"))
        InternalRef = GBConvert.FieldNumber(Row("InternalRef"))
        MainInternalRef = GBConvert.FieldNumber(Row("MainInternalRef"))
        InsertNum = CShort(GBConvert.FieldNumber(Row("InsertNum")))
        SCashState_InternalRef.SQLToVB(Row("SCashState_InternalRef"))
        TicketCompanyCode.SQLToVB(Row("TicketCompanyCode"))
        TicketCode.SQLToVB(Row("TicketCode"))
        TicketMinUnit = CShort(GBConvert.FieldNumber(Row("TicketMinUnit")))
        TicketUsage = CShort(GBConvert.FieldNumber(Row("TicketUsage")))
        TicketLabel.SQLToVB(Row("TicketLabel"))
        Quantity = CShort(GBConvert.FieldNumber(Row("Quantity")))
        LinkQuantity = CShort(GBConvert.FieldNumber(Row("LinkQuantity")))
        NumberOfUnit = CShort(GBConvert.FieldNumber(Row("NumberOfUnit")))
        MainCurrencyCode.SQLToVB(Row("MainCurrencyCode"))
        TicketPrice.SQLToVB(Row("TicketPrice"))
        Amount.SQLToVB(Row("Amount"))
        TaxRate.SQLToVB(Row("TaxRate"))
        PriceGroupCode.SQLToVB(Row("PriceGroupCode"))
        ClientCompanyCode.SQLToVB(Row("ClientCompanyCode"))
        Client_Code.SQLToVB(Row("Client_Code"))
        StartValidityDate.SQLToVB(Row("StartValidityDate"))
        EndValidityDate.SQLToVB(Row("EndValidityDate"))
        NumFirstTicket = CInt(GBConvert.FieldNumber(Row("NumFirstTicket")))
        NumControlTicket = CInt(GBConvert.FieldNumber(Row("NumControlTicket")))
        RealNumberOfPrinted = CShort(GBConvert.FieldNumber(Row("RealNumberOfPrinted")))
        Deposit.SQLToVB(Row("Deposit"))
    End Sub

    Private Function Values() As Object()
        Return {CInt(WorkTable), CompanyCode.Value, OrderCompanyCode.Value, Order_Code.Value, InternalRef, MainInternalRef, CInt(InsertNum), SCashState_InternalRef.Value,
            TicketCompanyCode.Value, TicketCode.Value, CInt(TicketMinUnit), CInt(TicketUsage), TicketLabel.Value, CInt(Quantity), CInt(LinkQuantity), CInt(NumberOfUnit),
            MainCurrencyCode.Value, TicketPrice.Value, Amount.Value, TaxRate.Value, PriceGroupCode.Value, ClientCompanyCode.Value, Client_Code.Value,
            GGGCLient.DateParameter(StartValidityDate), GGGCLient.DateParameter(EndValidityDate), NumFirstTicket, NumControlTicket, CInt(RealNumberOfPrinted), Deposit.Value}
    End Function

    ''' <summary>Records the line in its order, inside a transaction of its own when GCommit is True.</summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Dim ggc As GGGCLient = GGGCLient.GGC
        If Order_Code.Value = "" Then Return ggc.Fail("GSOOrder", "AddNew", "An order line needs an order")
        Return ggc.Write(GCommit, Function() ggc.Execute("GSOOrder", "AddNew", "INSERT INTO SOOrder (" & Columns & ") VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18, @p19, @p20, @p21, @p22, @p23, @p24, @p25, @p26, @p27, @p28)", Values()))
    End Function

    ''' <summary>Writes the line back (found by its order and InternalRef), inside a transaction of its own when GCommit is True.</summary>
    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Dim ggc As GGGCLient = GGGCLient.GGC
        Return ggc.Write(GCommit, Function() ggc.Execute("GSOOrder", "Update", "UPDATE SOOrder SET WorkTable = @p0, CompanyCode = @p1, MainInternalRef = @p5, InsertNum = @p6, SCashState_InternalRef = @p7, TicketCompanyCode = @p8, TicketCode = @p9, TicketMinUnit = @p10, TicketUsage = @p11, TicketLabel = @p12, Quantity = @p13, LinkQuantity = @p14, NumberOfUnit = @p15, MainCurrencyCode = @p16, TicketPrice = @p17, Amount = @p18, TaxRate = @p19, PriceGroupCode = @p20, ClientCompanyCode = @p21, Client_Code = @p22, StartValidityDate = @p23, EndValidityDate = @p24, NumFirstTicket = @p25, NumControlTicket = @p26, RealNumberOfPrinted = @p27, Deposit = @p28 WHERE OrderCompanyCode = @p2 AND Order_Code = @p3 AND InternalRef = @p4", Values()))
    End Function

    ''' <summary>The first extra information of the line, by NumOrder; FindNextSMIOrder gives the next ones.</summary>
    Public Function FindFirstSMIOrder(ByRef SMIOrder As GSMIOrder) As Boolean
        Dim rows As DataTable = GGGCLient.GGC.Query("GSOOrder", "FindFirstSMIOrder", "SELECT * FROM SMIOrder WHERE CompanyCode = @p0 AND Order_Code = @p1 AND SOOrder_InternalRef = @p2 ORDER BY NumOrder, InternalRef", CompanyCode.Value, Order_Code.Value, InternalRef)
        m_Infos = If(rows Is Nothing, Nothing, New Queue(Of DataRow)(rows.Rows.Cast(Of DataRow)()))
        Return FindNextSMIOrder(SMIOrder)
    End Function

    ''' <summary>The next extra information of FindFirstSMIOrder (a new object each time); False after the last.</summary>
    Public Function FindNextSMIOrder(ByRef SMIOrder As GSMIOrder) As Boolean
        If m_Infos Is Nothing OrElse m_Infos.Count = 0 Then Return False
        SMIOrder = New GSMIOrder()
        SMIOrder.Load(m_Infos.Dequeue())
        Return True
    End Function
End Class

''' <summary>
''' An extra information of an order line (table SMIOrder): the value Info of the more info
''' MoreInfoCode for the unit NumOrder of the line SOOrder_InternalRef.
''' </summary>
Public Class GSMIOrder
    Public WorkTable As EOrderWorkTable
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Order_Code As New GBString()
    Public SOOrder_InternalRef As Double
    Public InternalRef As Double
    Public ReadOnly MoreInfoCompanyCode As New GBString()
    Public ReadOnly MoreInfoCode As New GBString()
    Public ReadOnly Info As New GBString()
    Public NumOrder As Short

    Friend Sub Load(ByVal Row As DataRow)
        WorkTable = CType(CInt(GBConvert.FieldNumber(Row("WorkTable"))), EOrderWorkTable)
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Order_Code.SQLToVB(Row("Order_Code"))
        SOOrder_InternalRef = GBConvert.FieldNumber(Row("SOOrder_InternalRef"))
        InternalRef = GBConvert.FieldNumber(Row("InternalRef"))
        MoreInfoCompanyCode.SQLToVB(Row("MoreInfoCompanyCode"))
        MoreInfoCode.SQLToVB(Row("MoreInfoCode"))
        Info.SQLToVB(Row("Info"))
        NumOrder = CShort(GBConvert.FieldNumber(Row("NumOrder")))
    End Sub

    ''' <summary>Records the information of its line, inside a transaction of its own when GCommit is True.</summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Dim ggc As GGGCLient = GGGCLient.GGC
        Return ggc.Write(GCommit, Function() ggc.Execute("GSMIOrder", "AddNew", "INSERT INTO SMIOrder (WorkTable, CompanyCode, Order_Code, SOOrder_InternalRef, InternalRef, MoreInfoCompanyCode, MoreInfoCode, Info, NumOrder) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)",
            CInt(WorkTable), CompanyCode.Value, Order_Code.Value, SOOrder_InternalRef, InternalRef, MoreInfoCompanyCode.Value, MoreInfoCode.Value, Info.Value, CInt(NumOrder)))
    End Function
End Class

''' <summary>
''' A payment order of a client (table PaymentOrder): money the client has paid, or is to pay, on
''' his account, in a payment type and currency. WorkTable tells where it stands: waiting to be
''' encashed at the till, encashed, or its encashment cancelled.
''' </summary>
Public Class GPaymentOrder
    Public WorkTable As EPaymentOrderWorkTable
    ''' <summary>The company of the client.</summary>
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    Public ReadOnly Client_Code As New GBString()
    Public ReadOnly ContractCustomer_Code As New GBString()
    Public ReadOnly Payment_CompanyCode As New GBString()
    Public ReadOnly PaymentTypeCode As New GBString()
    Public ReadOnly Currency_CompanyCode As New GBString()
    Public ReadOnly CurrencyCode As New GBString()
    ''' <summary>The amount in the main currency.</summary>
    Public ReadOnly Amount As New GBDouble()
    Public ReadOnly CurrencyAmount As New GBDouble()
    Public ReadOnly Difference As New GBDouble()
    Public ReadOnly PaymentDate As New GBDate()

    Friend Sub Load(ByVal Row As DataRow)
        WorkTable = CType(CInt(GBConvert.FieldNumber(Row("WorkTable"))), EPaymentOrderWorkTable)
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("Code"))
        Client_Code.SQLToVB(Row("Client_Code"))
        ContractCustomer_Code.SQLToVB(Row("ContractCustomer_Code"))
        Payment_CompanyCode.SQLToVB(Row("Payment_CompanyCode"))
        PaymentTypeCode.SQLToVB(Row("PaymentTypeCode"))
        Currency_CompanyCode.SQLToVB(Row("Currency_CompanyCode"))
        CurrencyCode.SQLToVB(Row("CurrencyCode"))
        Amount.SQLToVB(Row("Amount"))
        CurrencyAmount.SQLToVB(Row("CurrencyAmount"))
        Difference.SQLToVB(Row("Difference"))
        PaymentDate.SQLToVB(Row("PaymentDate"))
    End Sub

    ''' <summary>Moves the payment order to another work table, inside a transaction of its own when GCommit is True.</summary>
    Public Function Transfer(ByVal NewWorkTable As EPaymentOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim ggc As GGGCLient = GGGCLient.GGC
        Dim result As Boolean = ggc.Write(GCommit, Function() ggc.Execute("GPaymentOrder", "Transfer", "UPDATE PaymentOrder SET WorkTable = @p2 WHERE CompanyCode = @p0 AND Code = @p1", CompanyCode.Value, Code.Value, CInt(NewWorkTable)))
        If result Then WorkTable = NewWorkTable
        Return result
    End Function
End Class

Public Class GCollectionGOrder
    Inherits GGenericCollection(Of GOrder)
End Class

Public Class GCollectionGSOOrder
    Inherits GGenericCollection(Of GSOOrder)
End Class

Public Class GCollectionGPaymentOrder
    Inherits GGenericCollection(Of GPaymentOrder)
End Class
