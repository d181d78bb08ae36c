Imports GBasic

''' <summary>
''' The component of the free-time card application (table CardComponent of the card engine names
''' it for ECFreeTime): a card of ski credit and insurance days bought with a ski pass, which the
''' cashier tops up (add-ons), pays back or turns into credit. The contracts of the card program
''' (management models) are kept in the free-time database (DSN GFreeTime).
''' </summary>
Public Class GGFreeTime
    Inherits GBCard.GCardComponent

    Private Const Dsn As String = "GFreeTime"

    Private Shared m_DB As GMDB

    ''' <summary>The last error of the component.</summary>
    Public ReadOnly Property [Error] As New GError()

    ''' <summary>Reads the contracts that a condition selects; Nothing, with Error set, when they can't be read.</summary>
    Private Function FindModels(ByVal Method As String, ByVal Where As String, ByVal ParamArray Values() As Object) As DataTable
        Dim rows As DataTable = Nothing
        If m_DB Is Nothing Then
            Dim db As New GMDB()
            If db.Init(Dsn) Then m_DB = db
        End If
        If m_DB IsNot Nothing AndAlso m_DB.ExecuteQueryWithResultNoNbr("SELECT * FROM FreeTimeManagementModel WHERE " & Where & " ORDER BY Code", rows, Values) Then Return rows
        [Error].InitWithString("Cannot read the free-time database", EErrorLevel.EError, "GGFreeTime", Method, Dsn, "", 0, "")
        Return Nothing
    End Function

    ''' <summary>The first contract of the rows; False, with Error set, when there is none.</summary>
    Private Function TakeModel(ByVal Method As String, ByVal Rows As DataTable, ByVal What As String, ByRef ManagementModel As GManagementModel) As Boolean
        If Rows Is Nothing Then Return False
        If Rows.Rows.Count = 0 Then
            [Error].InitWithString("No free-time contract", EErrorLevel.EError, "GGFreeTime", Method, What, "", 0, "")
            Return False
        End If
        ManagementModel = New GManagementModel()
        ManagementModel.Load(Rows.Rows(0))
        Return True
    End Function

    ''' <summary>A new free-time card.</summary>
    Public Overrides Function CreateCard() As GBCard.GCardCard
        Return New GType()
    End Function

    ''' <summary>The contract of a company's free-time card program with its code.</summary>
    Public Overrides Function FindManagementModel(ByVal CompanyCode As String, ByVal CardType As GData.GDeclaration.ECardType, ByVal ContractCode As String, ByRef ManagementModel As GBCard.GCardManagementModel) As Boolean
        Dim model As GManagementModel = Nothing
        If Not TakeModel("FindManagementModel", FindModels("FindManagementModel", "CompanyCode = @p0 AND Code = @p1", CompanyCode, ContractCode), ContractCode, model) Then Return False
        ManagementModel = model
        Return True
    End Function

    ''' <summary>
    ''' The contract of a company's free-time cards bought with a ski pass ticket (its code
    ''' followed by its usage); False, with Error set, when no contract has that ticket.
    ''' </summary>
    Public Function FindManagementModelFromTicket(ByVal CompanyCode As GBString, ByVal CardType As GData.GDeclaration.ECardType, ByVal TicketCodeUsage As GBString, ByRef ManagementModel As GManagementModel) As Boolean
        Return TakeModel("FindManagementModelFromTicket", FindModels("FindManagementModelFromTicket", "CompanyCode = @p0 AND SkiPassTicket = @p1", CompanyCode.Value, TicketCodeUsage.Value), TicketCodeUsage.Value, ManagementModel)
    End Function
End Class

''' <summary>
''' A contract of the free-time card program (table FreeTimeManagementModel). Its ticket codes are
''' written with their usage.
''' </summary>
Public Class GManagementModel
    Inherits GBCard.GCardManagementModel

    Public ReadOnly Code As New GBString()
    Public ReadOnly Label As New GBString()
    Public ReadOnly DayTicketCode As New GBString()
    Public ReadOnly HalfDayTicketCode As New GBString()
    Public ReadOnly NightTicketCode As New GBString()
    Public ReadOnly InsuranceTicketCode As New GBString()
    Public ReadOnly GuaranteeTicketCode As New GBString()
    ''' <summary>The ticket that puts credit on a card.</summary>
    Public ReadOnly AddOnTicketCode As New GBString()
    ''' <summary>The ticket that gives a card's credit back.</summary>
    Public ReadOnly RepaymentTicketCode As New GBString()
    ''' <summary>The price group that prices the add-ons of an expired card.</summary>
    Public ReadOnly LastYearPriceGroupCode As New GBString()

    Friend Sub Load(ByVal Row As DataRow)
        Code.SQLToVB(Row("Code"))
        Label.SQLToVB(Row("Label"))
        DayTicketCode.SQLToVB(Row("DayTicketCode"))
        HalfDayTicketCode.SQLToVB(Row("HalfDayTicketCode"))
        NightTicketCode.SQLToVB(Row("NightTicketCode"))
        InsuranceTicketCode.SQLToVB(Row("InsuranceTicketCode"))
        GuaranteeTicketCode.SQLToVB(Row("GuaranteeTicketCode"))
        AddOnTicketCode.SQLToVB(Row("AddOnTicketCode"))
        RepaymentTicketCode.SQLToVB(Row("RepaymentTicketCode"))
        LastYearPriceGroupCode.SQLToVB(Row("LastYearPriceGroupCode"))
    End Sub

    Public Overrides Function GetLabel() As String
        Return Label.Value
    End Function

    ''' <summary>A free-time card limits nothing of the sale: its operations are booked by its own window.</summary>
    Public Overrides Sub GetSaleParameter(ByVal Card As GBCard.GCardCard, ByVal SaleParameter As GBCard.GSaleParameterCard)
        SaleParameter.MaxQuantity = -1
    End Sub
End Class
