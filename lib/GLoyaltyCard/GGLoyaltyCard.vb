Imports GBasic

''' <summary>
''' The component of the loyalty card application (table CardComponent of the card engine names it
''' for ECardTypeMemberCard): the clients' member cards, known by their badge. Its management
''' models are the loyalty contracts of the GData table Contract.
''' </summary>
Public Class GGLoyaltyCard
    Inherits GBCard.GCardComponent

    ''' <summary>The loyalty contract of a company by its code; False when there is none.</summary>
    Public Overrides Function FindManagementModel(ByVal CompanyCode As String, ByVal CardType As GData.GDeclaration.ECardType, ByVal ContractCode As String, ByRef ManagementModel As GBCard.GCardManagementModel) As Boolean
        Dim rows As DataTable = Nothing
        Using data As New GMDB()
            If Not data.Init(New GData.GDGlobal().GD.DSN) OrElse Not data.ExecuteQueryWithResultNoNbr("SELECT * FROM Contract WHERE CompanyCode = @p0 AND Code = @p1", rows, CompanyCode, ContractCode) OrElse rows.Rows.Count = 0 Then Return False
            Dim model As New GLoyaltyContract(rows.Rows(0))
            If Not data.ExecuteQueryWithResultNoNbr("SELECT PriceGroup_Code FROM ContractPriceGroup WHERE CompanyCode = @p0 AND Contract_Code = @p1 ORDER BY PriceGroup_Code", rows, CompanyCode, ContractCode) Then Return False
            For Each row As DataRow In rows.Rows
                model.PriceGroupCodes.Add(GBString.ConvertFromSQL(row("PriceGroup_Code")))
            Next
            ManagementModel = model
        End Using
        Return True
    End Function
End Class

''' <summary>
''' A loyalty contract: the price group it privileges, the price groups that a card under it opens
''' to the sale (ContractPriceGroup) and the ticket a new card carries (CardTicket_Code).
''' </summary>
Friend Class GLoyaltyContract
    Inherits GBCard.GLoyaltyManagementModel

    Private ReadOnly m_Label As String
    Private ReadOnly m_PrivilegedPriceGroup As String
    Private ReadOnly m_CardTicketCode As String
    Friend ReadOnly PriceGroupCodes As New List(Of String)

    Friend Sub New(ByVal Row As DataRow)
        m_Label = GBString.ConvertFromSQL(Row("Label"))
        m_PrivilegedPriceGroup = GBString.ConvertFromSQL(Row("PrivilegedPriceGroup"))
        m_CardTicketCode = GBString.ConvertFromSQL(Row("CardTicket_Code"))
    End Sub

    Public Overrides Function GetLabel() As String
        Return m_Label
    End Function

    Public Overrides Function GetPrivilegedPriceGroup() As String
        Return m_PrivilegedPriceGroup
    End Function

    Public Overrides Function GetInfoCreateCard(ByRef InfoCreateCard As String) As Boolean
        InfoCreateCard = m_CardTicketCode
        Return InfoCreateCard <> ""
    End Function

    ''' <summary>A card under the contract sells in the contract's price groups (the privileged one among them).</summary>
    Public Overrides Sub GetSaleParameter(ByVal Card As GBCard.GCardCard, ByVal SaleParameter As GBCard.GSaleParameterCard)
        SaleParameter.bSaleWithLoyaltyCard = True
        For Each code As String In PriceGroupCodes.Union({m_PrivilegedPriceGroup}).Where(Function(c) c <> "")
            SaleParameter.PriceGroupCodes.Add(code)
        Next
    End Sub
End Class
