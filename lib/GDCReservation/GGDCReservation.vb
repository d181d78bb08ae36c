Imports GBasic

''' <summary>
''' The flight-reservation contracts (table ContractReservation of the data database), reached
''' through the data engine as GD.GDCReservation.
''' </summary>
Public Class GGDCReservation
    Inherits GDBComponent

    ''' <summary>Reads a contract into Contract (made when Nothing, so the caller always has one); False when it is not found.</summary>
    Public Function FindContract(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Contract As GContract) As Boolean
        If Contract Is Nothing Then Contract = New GContract()
        Dim row As DataRow = FindCodeRow("ContractReservation", CompanyCode, Code)
        If row Is Nothing Then Return False
        Contract.CompanyCode.SQLToVB(row("CompanyCode"))
        Contract.PriceGroup_Code.SQLToVB(row("PriceGroup_Code"))
        Return True
    End Function
End Class

''' <summary>A flight-reservation contract: its sales use the one price group PriceGroup_Code.</summary>
Public Class GContract
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly PriceGroup_Code As New GBString()
End Class
