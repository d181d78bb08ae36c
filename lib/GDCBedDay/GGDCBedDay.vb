Imports GBasic

''' <summary>
''' The bed-day contracts (table ContractBedDay of the data database), reached through the data
''' engine as GD.GDCBedDay.
''' </summary>
Public Class GGDCBedDay
    Inherits GDBComponent

    ''' <summary>
    ''' Reads a contract into Contract, which is made when it is Nothing (so the caller always has
    ''' one) and otherwise filled in place; False, with Contract left as it was, when the contract
    ''' is not found.
    ''' </summary>
    Public Function FindContract(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Contract As GContract) As Boolean
        If Contract Is Nothing Then Contract = New GContract()
        Dim row As DataRow = FindCodeRow("ContractBedDay", CompanyCode, Code)
        If row Is Nothing Then Return False
        Contract.Load(row)
        Return True
    End Function
End Class

''' <summary>
''' A bed-day contract: its customer's guests use Ticket each day, and only the use above
''' NumberOfDay a day is billed; with SixDays, Saturdays are billed in full.
''' </summary>
Public Class GContract
    Public ReadOnly CompanyCode As New GBString()
    ''' <summary>The price group that the contract's sales use.</summary>
    Public ReadOnly PriceGroup_Code As New GBString()
    Public ReadOnly Ticket_Code As New GBString()
    Public ReadOnly Ticket_minunit As New GBInteger()
    ''' <summary>The number of tickets a day that the contract covers.</summary>
    Public NumberOfDay As Integer
    Public ReadOnly SixDays As New GBBoolean()

    Friend Sub Load(ByVal Row As DataRow)
        CompanyCode.SQLToVB(Row("CompanyCode"))
        PriceGroup_Code.SQLToVB(Row("PriceGroup_Code"))
        Ticket_Code.SQLToVB(Row("Ticket_Code"))
        Ticket_minunit.Value = CInt(If(GBConvert.FieldValue(Row("Ticket_MinUnit")), 0))
        NumberOfDay = CInt(If(GBConvert.FieldValue(Row("NumberOfDay")), 0))
        SixDays.SQLToVB(Row("SixDays"))
    End Sub
End Class
