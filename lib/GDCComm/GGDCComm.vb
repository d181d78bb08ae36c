Imports GBasic

''' <summary>
''' The commercial contracts (table ContractComm of the data database), reached through the data
''' engine as GD.GDCComm. The flight-ticket and ride contracts have the same shape and are read
''' through this class from their own tables (GD.GDCB, GD.GDCRide).
''' </summary>
Public Class GGDCComm
    Inherits GDBComponent
    Private ReadOnly m_Table As String

    Public Sub New(Optional ByVal Table As String = "ContractComm")
        m_Table = Table
    End Sub

    ''' <summary>Reads a contract into Contract (made when Nothing); False when it is not found.</summary>
    Public Function FindContract(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Contract As GContract) As Boolean
        If Contract Is Nothing Then Contract = New GContract()
        Dim row As DataRow = FindCodeRow(m_Table, CompanyCode, Code)
        If row Is Nothing Then Return False
        Contract.CompanyCode.SQLToVB(row("CompanyCode"))
        Contract.Code.SQLToVB(row("Code"))
        Contract.PrivilegedPriceGroup.SQLToVB(row("PrivilegedPriceGroup"))
        Return True
    End Function

    ''' <summary>Runs a query on the contracts' database (their price groups, in ContractPriceGroup).</summary>
    Public Function ExecuteQueryWithResult(ByVal Sql As String, ByRef Result As GMDBResultSet, ByRef Number As Integer) As Boolean
        Return DB IsNot Nothing AndAlso DB.ExecuteQueryWithResult(Sql, Result, Number)
    End Function
End Class

''' <summary>A contract with its price groups in ContractPriceGroup; PrivilegedPriceGroup is offered first.</summary>
Public Class GContract
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    Public ReadOnly PrivilegedPriceGroup As New GBString()
End Class
