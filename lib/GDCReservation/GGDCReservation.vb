Imports GBasic

''' <summary>
''' The flight-reservation contracts (table ContractReservation of the data database), reached
''' through the data engine as GD.GDCReservation.
''' </summary>
Public Class GGDCReservation
    Private m_DB As GMDB

    ''' <summary>Opens the database of the contracts, named by its DSN; the data engine calls it at its Init.</summary>
    Public Function Init(ByVal Dsn As String) As Boolean
        If m_DB IsNot Nothing Then m_DB.Dispose()
        m_DB = New GMDB()
        Return m_DB.Init(Dsn)
    End Function

    ''' <summary>Reads a contract into Contract (made when Nothing, so the caller always has one); False when it is not found.</summary>
    Public Function FindContract(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Contract As GContract) As Boolean
        If Contract Is Nothing Then Contract = New GContract()
        Dim rows As DataTable = Nothing
        If m_DB Is Nothing OrElse Not m_DB.ExecuteQueryWithResultNoNbr("SELECT * FROM ContractReservation WHERE CompanyCode = @p0 AND Code = @p1", rows, CompanyCode.Value, Code.Value) Then Return False
        If rows.Rows.Count = 0 Then Return False
        Contract.CompanyCode.SQLToVB(rows.Rows(0)("CompanyCode"))
        Contract.PriceGroup_Code.SQLToVB(rows.Rows(0)("PriceGroup_Code"))
        Return True
    End Function
End Class

''' <summary>A flight-reservation contract: its sales use the one price group PriceGroup_Code.</summary>
Public Class GContract
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly PriceGroup_Code As New GBString()
End Class
