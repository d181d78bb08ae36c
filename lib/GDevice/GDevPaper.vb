Imports GBasic

''' <summary>A kind of paper or card stock that the printers take, of a company.</summary>
Public Class GDevPaper
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly PaperCode As New GBString()
End Class

''' <summary>Papers, by key.</summary>
Public Class GCollectionGDevPaper
    Inherits GGenericCollection(Of GDevPaper)
End Class

''' <summary>The personalisation of a card: whose it is and until when.</summary>
Public Class GPersoClient
    Public ClientCode As String
    Public ContractCode As String
    Public EndValidityDate As Date
    Public CardType As Integer
End Class
