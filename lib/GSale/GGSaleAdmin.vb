Imports GBasic

Partial Public Class GGSale
    ''' <summary>The DSN of the shared sale database (every company is in it); Nothing when it is not there.</summary>
    Public Function GetDSN(ByVal CompanyCode As String) As GDsn
        Return New GDsnDatabaseConfigurator(DSN).GetDSN(CompanyCode)
    End Function
End Class
