Imports GBasic

''' <summary>
''' The DTA library (the electronic data interchange of the sales): its databases are kept in the
''' one database of DSN GDta.
''' </summary>
Public Class GGDta
    Private Const Dsn As String = "GDta"

    ''' <summary>The settings of the DTA databases: their DSN (GetDSN).</summary>
    Public Shared Function GetDatabaseConfigurator() As IDatabaseConfigurator
        Return New GDsnDatabaseConfigurator(Dsn)
    End Function
End Class
