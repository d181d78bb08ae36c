Imports GBasic

Partial Public Class GGGCLient
    ''' <summary>The DSN of the client database (every company is in it); Nothing when it is not there.</summary>
    Public Function GetDSN(ByVal CompanyCode As String) As GDsn
        Return New GDsnDatabaseConfigurator(DSN).GetDSN(CompanyCode)
    End Function
End Class
