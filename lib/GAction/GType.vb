Imports System.Globalization

''' <summary>
''' A card of the discount application: the credit, debit and member cards that the card reader of
''' the card engine (GCard) reads as its Card. Beside the lines the card keeps (GBCard.GCardCard), a
''' debit card keeps the credit loaded on it (Credit=&lt;x&gt;, a point for decimals) and any card its
''' end of validity (ExpiryDate=yyyy-MM-dd).
''' </summary>
Public Class GType
    Inherits GBCard.GCardCard

    ''' <summary>
    ''' The discount granted so far with the card (the total of the amounts its sales put on it); a
    ''' credit card may not take it below zero. On a debit card, what it paid.
    ''' </summary>
    Public ReadOnly Property TotDiscountAmount As Double
        Get
            Return NumberValue("Amount")
        End Get
    End Property

    ''' <summary>What a debit card may still pay: the credit loaded, less what it paid.</summary>
    Public ReadOnly Property Balance As Double
        Get
            Return NumberValue("Credit") - TotDiscountAmount
        End Get
    End Property

    ''' <summary>The last day the card is valid; Date.MinValue when it has none.</summary>
    Public ReadOnly Property ExpiryDate As Date
        Get
            Dim line As String = WriteData().FirstOrDefault(Function(l) l.StartsWith("ExpiryDate=", StringComparison.OrdinalIgnoreCase))
            Dim value As Date
            If line Is Nothing OrElse Not Date.TryParseExact(line.Substring(11).Trim(), "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, value) Then Return Date.MinValue
            Return value
        End Get
    End Property

    ''' <summary>Loads credit on a debit card.</summary>
    Friend Sub AddCredit(ByVal Amount As Double)
        SetValue("Credit", (NumberValue("Credit") + Amount).ToString("R", CultureInfo.InvariantCulture))
    End Sub
End Class
