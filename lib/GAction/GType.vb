''' <summary>
''' A card of the discount application: the credit, debit and member cards that the card reader of
''' the card engine (GCard) reads as its Card.
''' </summary>
Public Class GType
    ''' <summary>The discount granted so far with the card; a credit card may not take it below zero.</summary>
    Public Property TotDiscountAmount As Double
End Class
