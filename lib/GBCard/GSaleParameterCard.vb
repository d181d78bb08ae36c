Imports GBasic

''' <summary>
''' What a card under its management model lets the sale do (GCardManagementModel.GetSaleParameter).
''' The sale hands in what it knows and its own limitation lists; the model fills the lists in
''' place (an empty list limits nothing) and sets the limits, discounts and flags, which the sale
''' reads back.
''' </summary>
Public Class GSaleParameterCard
    ''' <summary>In: the birth date of the card's client (loyalty card).</summary>
    Public BirthDate As New GBDate()
    ''' <summary>In: the start of validity of the sale.</summary>
    Public StartValidityDate As New GBDate()

    ''' <summary>The contract customers that the sale may take.</summary>
    Public ContractCustomerCodes As New GCollectionString()
    ''' <summary>The price groups that the sale may take.</summary>
    Public PriceGroupCodes As New GCollectionString()
    ''' <summary>The tickets that the sale may sell (codes without their usage).</summary>
    Public TicketCodes As New GCollectionString()
    ''' <summary>The usages of tickets that the sale may sell.</summary>
    Public TicketUsages As New GCollectionString()
    ''' <summary>The customer type that the price groups of the sale must have; empty for any.</summary>
    Public CustomerTypeCode As New GBString()

    ''' <summary>
    ''' In: the quantity already sold with the card in the transaction. Out: the quantity that may
    ''' still be sold; 0 for none (the sale goes on to the payment), -1 for no limit.
    ''' </summary>
    Public MaxQuantity As Short
    ''' <summary>The least quantity to sell with the card; 0 leaves the sale's own.</summary>
    Public MinQuantity As Short

    ''' <summary>The discount that the card gives on the discount tickets, in percent of the price.</summary>
    Public DiscountRate As Double
    ''' <summary>The tickets that get the discount, keyed by ticket code followed by its minimum unit.</summary>
    Public DiscountTickets As New Collection()
    ''' <summary>The most discount that the card may give; 0 for no discount.</summary>
    Public MaxDiscountAmount As Double
    ''' <summary>How a discount per unit is rounded.</summary>
    Public RoundRule As ERoundDoubleMode

    ''' <summary>The most that may be paid with the card in a transaction; 0 when it pays nothing.</summary>
    Public MaxDebitAmount As Double
    ''' <summary>The ticket of a payment with the card (a debit line); the sale hands in its own to be filled.</summary>
    Public DebitTicketCode As New GBString()
    ''' <summary>The usage of the debit ticket.</summary>
    Public DebitTicketUsage As Short

    ''' <summary>The tickets of the sale are written on the client's card (the badge read).</summary>
    Public bSaleWithLoyaltyCard As Boolean
    ''' <summary>The start of validity of the sale may not be changed.</summary>
    Public LockStartValidityDate As Boolean
End Class
