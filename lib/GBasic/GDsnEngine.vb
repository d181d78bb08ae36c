''' <summary>
''' An engine whose database is named by a DSN (the accounting and invoicing engines): what the
''' admin component calls of it, its connection, DSN and SQL Server database, and the settings
''' that the admin's database window reads: the admin's own job, which creates the database from
''' the script &lt;DSN&gt;.jpa.
''' </summary>
Public MustInherit Class GDsnEngine
    Inherits GDsnDatabaseConfigurator
    Protected DB As GMDB

    ''' <summary>The name of the engine's DSN.</summary>
    Public ReadOnly Property DSN As String

    Protected Sub New(ByVal DSN As String)
        MyBase.New(DSN)
        Me.DSN = DSN
    End Sub

    ''' <summary>The engine its DSN is kept for (Access unless it is kept as a SQL Server one).</summary>
    Public ReadOnly Property BaseType As EDBDriverType
        Get
            Return If(New GDsn().Find(DSN, EDBDriverType.GDBDRIVER_SQLServer), EDBDriverType.GDBDRIVER_SQLServer, EDBDriverType.GDBDRIVER_Access)
        End Get
    End Property

    ''' <summary>Opens the database again (after DisconnectDB).</summary>
    Public Function ConnectDB() As Boolean
        DisconnectDB()
        DB = New GMDB()
        If DB.Init(DSN) Then Return True
        DB = Nothing
        Return False
    End Function

    Public Sub DisconnectDB()
        If DB IsNot Nothing Then DB.Dispose()
        DB = Nothing
    End Sub

    ''' <summary>The SQL Server database of a company: the DSN's name and the company's code.</summary>
    Public Overrides Function SQLServerDBName(ByVal CompanyCode As String) As String
        Return DSN & CompanyCode
    End Function

    Public Overrides ReadOnly Property JobType As EDBJob
        Get
            Return EDBJob.EJAdmin
        End Get
    End Property

    ''' <summary>Writes the engine of the database, and its server, into GPath\INI\&lt;DSN&gt;.ini [Database].</summary>
    Public Function WriteDriverTypeInConfig(ByVal DriverType As EDBDriverType, ByVal Server As String) As Boolean
        Dim gb As GGBasic = New GBGlobal().GB
        Dim config As New GConfig()
        config.Init(gb.ConcatDirectoryFile(gb.GPath, "INI\" & DSN & ".ini"))
        Return config.WriteString("Database", "DriverType", If(DriverType = EDBDriverType.GDBDRIVER_SQLServer, "SQL", "ACCESS")) AndAlso config.WriteString("Database", "Server", Server)
    End Function
End Class
