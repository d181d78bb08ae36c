Imports GBasic

''' <summary>
''' A contract customer (table ContractCustomer): a business customer that buys under a contract,
''' whose kind is ContractType, within its sale calendar (periods of Calendar_Type ECTSale).
''' </summary>
Public Class GContractCustomer
    Implements IDataRowEntity

    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    Public ReadOnly Name As New GBString()
    Public ReadOnly Address1 As New GBString()
    Public ReadOnly Address2 As New GBString()
    Public ReadOnly Address3 As New GBString()
    Public ReadOnly PostCode As New GBString()
    Public ReadOnly Town As New GBString()
    Public ReadOnly Comment As New GBString()
    Public ReadOnly CustomerType As New GBString()
    ''' <summary>The customer pays at the cash desk rather than on invoice.</summary>
    Public ReadOnly CashDeskPayment As New GBBoolean()
    ''' <summary>Its sales carry a voucher number.</summary>
    Public ReadOnly NumberOfVoucher As New GBBoolean()
    ''' <summary>Its sales are orders.</summary>
    Public ReadOnly OrderEntry As New GBBoolean()
    ''' <summary>Its invoices are made per group of tickets.</summary>
    Public ReadOnly InvoicingWithGroup As New GBBoolean()
    ''' <summary>The group of the tickets it pays at term.</summary>
    Public ReadOnly PaymentGroup_CompanyCode As New GBString()
    Public ReadOnly PaymentGroup_Type As New GBString()
    Public ReadOnly PaymentGroup_Code As New GBString()
    Public ContractType As EContractCUType
    Public ReadOnly Contract_CompanyCode As New GBString()
    Public ReadOnly Contract_Code As New GBString()
    Private m_SaleCalendarCode As String = ""

    Friend Sub Load(ByVal Row As DataRow) Implements IDataRowEntity.Load
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("Code"))
        Name.SQLToVB(Row("Name"))
        Address1.SQLToVB(Row("Address1"))
        Address2.SQLToVB(Row("Address2"))
        Address3.SQLToVB(Row("Address3"))
        PostCode.SQLToVB(Row("PostCode"))
        Town.SQLToVB(Row("Town"))
        Comment.SQLToVB(Row("Comment"))
        CustomerType.SQLToVB(Row("CustomerType"))
        CashDeskPayment.SQLToVB(Row("CashDeskPayment"))
        NumberOfVoucher.SQLToVB(Row("NumberOfVoucher"))
        OrderEntry.SQLToVB(Row("OrderEntry"))
        InvoicingWithGroup.SQLToVB(Row("InvoicingWithGroup"))
        PaymentGroup_CompanyCode.SQLToVB(Row("PaymentGroup_CompanyCode"))
        PaymentGroup_Type.SQLToVB(Row("PaymentGroup_Type"))
        PaymentGroup_Code.SQLToVB(Row("PaymentGroup_Code"))
        ContractType = CType(CInt(GBConvert.FieldValue(Row("ContractType"))), EContractCUType)
        Contract_CompanyCode.SQLToVB(Row("Contract_CompanyCode"))
        Contract_Code.SQLToVB(Row("Contract_Code"))
        m_SaleCalendarCode = GBString.ConvertFromSQL(Row("SaleCalendar_Code"))
    End Sub

    ''' <summary>
    ''' True when the customer may buy now: it has no sale calendar, or now lies in a period of it.
    ''' False sets GD.Error.
    ''' </summary>
    Public Function ValidateContractCustomerSale() As Boolean
        If m_SaleCalendarCode = "" Then Return True
        Dim rows As DataTable = GGData.GD.Query("GContractCustomer", "ValidateContractCustomerSale", "SELECT StartDate FROM Period WHERE CompanyCode = @p0 AND Calendar_Type = @p1 AND Calendar_Code = @p2 AND StartDate <= @p3 AND EndDate >= @p3",
            CompanyCode.Value, CInt(ECalendarType.ECTSale), m_SaleCalendarCode, GGData.DateParameter(Now))
        If rows Is Nothing Then Return False
        If rows.Rows.Count > 0 Then Return True
        GGData.GD.Error.InitWithString("Contract customer " & Code.Value & " out of its sale calendar", EErrorLevel.EError, "GContractCustomer", "ValidateContractCustomerSale", Code.Value, "", 0, "")
        Return False
    End Function
End Class

''' <summary>A card contract (table Contract): the price groups of its customers are in table ContractPriceGroup.</summary>
Public Class GContract
    Implements IDataRowEntity

    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    ''' <summary>The price group chosen first for its customers.</summary>
    Public ReadOnly PrivilegedPriceGroup As New GBString()

    Friend Sub Load(ByVal Row As DataRow) Implements IDataRowEntity.Load
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("Code"))
        PrivilegedPriceGroup.SQLToVB(Row("PrivilegedPriceGroup"))
    End Sub
End Class
