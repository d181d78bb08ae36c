''' <summary>
''' A card of the discount application: the credit, debit and member cards that the card reader of
''' the card engine (GCard) reads as its Card.
''' </summary>
Public Class GType
    Inherits GBCard.GCardCard

    ''' <summary>
    ''' The discount granted so far with the card (the total of the amounts its sales put on it); a
    ''' credit card may not take it below zero.
    ''' </summary>
    Public ReadOnly Property TotDiscountAmount As Double
        Get
            Return NumberValue("Amount")
        End Get
    End Property
End Class
