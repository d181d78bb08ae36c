Imports GBasic

''' <summary>The entities of the data engine as objects: each getter gives Nothing when the entity is not found.</summary>
Public Class GDataProxy
    ''' <summary>
    ''' GD is read from GGData.GD anew at each use and not kept, so every getter works on whatever
    ''' engine GGData.GD holds at the moment of the call.
    ''' </summary>
    Private Shared ReadOnly Property GD As GGData
        Get
            Return GGData.GD
        End Get
    End Property

    Public Shared Function GetCompany(ByVal Code As String) As GCompany
        ' Each getter follows the same pattern: it makes an empty entity, lets the engine's Find
        ' method fill it, and gives it back only when that find returns True; otherwise the partly
        ' filled object is dropped and Nothing comes back.
        Dim company As New GCompany()
        Return If(GD.FindCompany(New GBString(Code), company), company, Nothing)
    End Function

    Public Shared Function GetCashDesk(ByVal CompanyCode As GBString, ByVal Code As GBString) As GCashDesk
        Dim cashDesk As New GCashDesk()
        Return If(GD.FindCashDesk(CompanyCode, Code, cashDesk), cashDesk, Nothing)
    End Function

    ''' <summary>The central desk that takes a desk's accounting data.</summary>
    Public Shared Function GetMasterAccountingDataCashDesk(ByVal CashDesk As GCashDesk) As GCashDesk
        ' A desk of Nothing gives Nothing at once, without calling
        ' FindMasterAccountingDataCashDesk.
        Return If(CashDesk Is Nothing, Nothing, CashDesk.FindMasterAccountingDataCashDesk())
    End Function

    ''' <summary>The central desk of a company.</summary>
    Public Shared Function GetCentral(ByVal CompanyCode As String) As GCashDesk
        ' A company's central desk is found by its TypeCode, not by its code. The rows are ordered
        ' by Code, so when a company has several central desks, the order between them is fixed by
        ' their codes.
        Dim row As DataRow = GD.FindRow("GDataProxy", "GetCentral", "Central cash desk of company " & CompanyCode, "SELECT * FROM CashDesk WHERE CompanyCode = @p0 AND TypeCode = @p1 ORDER BY Code", CompanyCode, CInt(ECashDeskType.ECDTCentral))
        If row Is Nothing Then Return Nothing
        Dim cashDesk As New GCashDesk()
        ' The row is loaded directly, because this desk is found by its type and no Find method of
        ' the engine is called.
        cashDesk.Load(row)
        Return cashDesk
    End Function

    Public Shared Function GetContractCustomer(ByVal CompanyCode As GBString, ByVal Code As GBString) As GContractCustomer
        Dim contractCustomer As New GContractCustomer()
        Return If(GD.FindContractCustomer(CompanyCode, Code, contractCustomer), contractCustomer, Nothing)
    End Function

    Public Shared Function GetCurrency(ByVal CompanyCode As GBString, ByVal Code As GBString) As GCurrency
        Dim currency As New GCurrency()
        Return If(GD.FindCurrency(CompanyCode, Code, currency), currency, Nothing)
    End Function

    Public Shared Function GetPaymentType(ByVal CompanyCode As GBString, ByVal Code As GBString) As GPaymentType
        Dim paymentType As New GPaymentType()
        Return If(GD.FindPaymentType(CompanyCode, Code, paymentType), paymentType, Nothing)
    End Function

    Public Shared Function GetPriceGroup(ByVal CompanyCode As GBString, ByVal Code As GBString) As GPriceGroup
        Dim priceGroup As New GPriceGroup()
        Return If(GD.FindPriceGroup(CompanyCode, Code, priceGroup), priceGroup, Nothing)
    End Function

    Public Shared Function GetSupport(ByVal Support As GCodeAndCompany) As GSupport
        Dim found As New GSupport()
        ' The plain strings of the code and company are wrapped in new GBString objects, because
        ' FindSupport takes GBString arguments.
        Return If(GD.FindSupport(New GBString(Support.CompanyCode), New GBString(Support.Code), found), found, Nothing)
    End Function

    ''' <summary>The ticket of a code whose units hold a usage.</summary>
    Public Shared Function GetTicket(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal Usage As Short) As GTicket
        Dim ticket As New GTicket()
        Return If(GD.FindTicketWithoutKey(CompanyCode, Code, Usage, ticket), ticket, Nothing)
    End Function

    Public Shared Function GetTicket(ByVal Ticket As GTicketCodeUsage) As GTicket
        ' CShort turns the usage into a Short. A usage outside the range of Short makes the call
        ' throw an OverflowException instead of returning Nothing.
        Return GetTicket(New GBString(Ticket.CompanyCode), New GBString(Ticket.Code), CShort(Ticket.Usage))
    End Function
End Class

''' <summary>The engine's values that the sale till's files name without the engine.</summary>
Public Module GDataExtensions
    ''' <summary>The main currency of the data (GD.MainCurrency).</summary>
    Public ReadOnly Property MainCurrency As GCurrency
        Get
            ' The property is read through at each access, so it always follows the main currency
            ' of the current engine.
            Return GGData.GD.MainCurrency
        End Get
    End Property
End Module
