Imports GBasic

''' <summary>A ticket line of a sale, as the ski-time application prices what the cards pay for it.</summary>
Public Class GTTicket
    Public Quantity As Short
    Public ReadOnly Code As New GBString()
    Public Usage As Short
    ''' <summary>The price of one.</summary>
    Public ReadOnly Price As New GBDouble()
End Class

''' <summary>Ticket lines, numbered from 1.</summary>
Public Class GCollectionGTTicket
    Inherits GGenericCollection(Of GTTicket)
End Class

''' <summary>
''' The credit of a ski-time ticket given back (by the barcode printed on it): Credit, the price
''' of its unused minutes, and Avoir, the part of it that the card or the sale gets.
''' </summary>
Public Class GDetailCredit
    Public BarCode As String = ""
    Public Credit As Double
    Public Avoir As Double
End Class

''' <summary>Credits, numbered from 1.</summary>
Public Class GCollectionGDetailCredit
    Inherits GGenericCollection(Of GDetailCredit)
End Class
