''' <summary>
''' A management model: a contract of the card program of a card application, found by the
''' application's component (GCardComponent.FindManagementModel). It decides what a card under it
''' lets the sale do.
''' </summary>
Public MustInherit Class GCardManagementModel
    ''' <summary>The label of the contract, as the cashier and the printed card read it.</summary>
    Public MustOverride Function GetLabel() As String

    ''' <summary>
    ''' Works out what Card, under this contract, lets the sale do: fills SaleParameter from what
    ''' the sale handed in (see GSaleParameterCard).
    ''' </summary>
    Public MustOverride Sub GetSaleParameter(ByVal Card As GCardCard, ByVal SaleParameter As GSaleParameterCard)
End Class

''' <summary>
''' The management model of a loyalty card program (the contract of a client's badge): beside the
''' sale parameters, the price group it privileges and the ticket a new card carries.
''' </summary>
Public MustInherit Class GLoyaltyManagementModel
    Inherits GCardManagementModel

    ''' <summary>The code of the price group that the sale takes for a client with a card of this contract.</summary>
    Public MustOverride Function GetPrivilegedPriceGroup() As String

    ''' <summary>
    ''' The code of the ticket that a new card of this contract carries when it is encoded (free,
    ''' valid until the end of the badge), in InfoCreateCard; False when the contract gives none.
    ''' </summary>
    Public MustOverride Function GetInfoCreateCard(ByRef InfoCreateCard As String) As Boolean
End Class
