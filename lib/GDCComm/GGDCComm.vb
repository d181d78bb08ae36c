Imports GBasic

''' <summary>
''' The commercial contracts (table ContractComm of the data database), reached through the data
''' engine as GD.GDCComm. The flight-ticket and ride contracts have the same shape and are read
''' through this class from their own tables (GD.GDCB, GD.GDCRide).
''' </summary>
Public Class GGDCComm
    Private ReadOnly m_Table As String
    Private m_DB As GMDB

    Public Sub New(Optional ByVal Table As String = "ContractComm")
        m_Table = Table
    End Sub

    ''' <summary>Opens the database of the contracts, named by its DSN; the data engine calls it at its Init.</summary>
    Public Function Init(ByVal Dsn As String) As Boolean
        If m_DB IsNot Nothing Then m_DB.Dispose()
        m_DB = New GMDB()
        Return m_DB.Init(Dsn)
    End Function

    ''' <summary>Reads a contract into Contract (made when Nothing); False when it is not found.</summary>
    Public Function FindContract(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Contract As GContract) As Boolean
        If Contract Is Nothing Then Contract = New GContract()
        Dim rows As DataTable = Nothing
        If m_DB Is Nothing OrElse Not m_DB.ExecuteQueryWithResultNoNbr("SELECT * FROM " & m_Table & " WHERE CompanyCode = @p0 AND Code = @p1", rows, CompanyCode.Value, Code.Value) Then Return False
        If rows.Rows.Count = 0 Then Return False
        Contract.CompanyCode.SQLToVB(rows.Rows(0)("CompanyCode"))
        Contract.Code.SQLToVB(rows.Rows(0)("Code"))
        Contract.PrivilegedPriceGroup.SQLToVB(rows.Rows(0)("PrivilegedPriceGroup"))
        Return True
    End Function

    ''' <summary>Runs a query on the contracts' database (their price groups, in ContractPriceGroup).</summary>
    Public Function ExecuteQueryWithResult(ByVal Sql As String, ByRef Result As GMDBResultSet, ByRef Number As Integer) As Boolean
        Return m_DB IsNot Nothing AndAlso m_DB.ExecuteQueryWithResult(Sql, Result, Number)
    End Function
End Class

''' <summary>A contract with its price groups in ContractPriceGroup; PrivilegedPriceGroup is offered first.</summary>
Public Class GContract
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    Public ReadOnly PrivilegedPriceGroup As New GBString()
End Class
