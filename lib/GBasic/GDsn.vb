''' <summary>
''' A data source name: the name by which a program opens a database. An Access DSN names a
''' database file (AccessDBQ); a SQL Server DSN names a server and a database, here the file
''' G7Path\SQLSERVER\&lt;server&gt;\&lt;database&gt;.MDB. The DSNs of this computer are kept in
''' GLocalPath\LocalIni\ODBC.INI, a section per name; a name not kept there names the file
''' GPath\DB\&lt;name&gt;.MDB.
''' </summary>
Public Class GDsn
    Public Property Name As String = ""
    Public Property Type As EDBDriverType = EDBDriverType.GDBDRIVER_Access
    Public Property AccessDBQ As String = ""
    Public Property SQLServer As String = ""
    Public Property SQLDatabase As String = ""

    Private Shared ReadOnly Property Registry As GConfig
        Get
            Dim gb As GGBasic = New GBGlobal().GB
            Dim config As New GConfig()
            config.Init(gb.ConcatDirectoryFile(gb.GLocalPath, "LocalIni\ODBC.INI"))
            Return config
        End Get
    End Property

    Public Shared Function MakeDsnAccess(ByVal Name As String, ByVal FileName As String) As GDsn
        Dim dsn As New GDsn()
        dsn.InitAccess(Name, FileName)
        Return dsn
    End Function

    Public Sub InitAccess(ByVal Name As String, ByVal FileName As String)
        Me.Name = Name
        Type = EDBDriverType.GDBDRIVER_Access
        AccessDBQ = FileName
    End Sub

    Public Sub InitSQLServer(ByVal Name As String, ByVal Server As String, ByVal Database As String)
        Me.Name = Name
        Type = EDBDriverType.GDBDRIVER_SQLServer
        SQLServer = Server
        SQLDatabase = Database
    End Sub

    ''' <summary>The database file the DSN names.</summary>
    Public ReadOnly Property FileName As String
        Get
            Dim gb As GGBasic = New GBGlobal().GB
            If Type = EDBDriverType.GDBDRIVER_SQLServer Then Return gb.ConcatDirectoryFile(GSQLServer.ServerFolder(SQLServer), SQLDatabase & ".MDB")
            Return AccessDBQ
        End Get
    End Property

    ''' <summary>Reads a kept DSN of the given engine; False when there is none.</summary>
    Public Function Find(ByVal Name As String, ByVal Type As EDBDriverType) As Boolean
        Dim registry As GConfig = GDsn.Registry
        Dim driver As String = ""
        If Not registry.ReadString(Name, "Driver", "", driver, False) OrElse CInt(driver) <> Type Then Return False
        Me.Name = Name
        Me.Type = Type
        registry.ReadString(Name, "DBQ", "", _AccessDBQ, False)
        registry.ReadString(Name, "Server", "", _SQLServer, False)
        registry.ReadString(Name, "Database", "", _SQLDatabase, False)
        Return True
    End Function

    ''' <summary>Keeps the DSN, replacing one of the same name; ShowError shows why it can't.</summary>
    Public Function Save(Optional ByVal ShowError As Boolean = False) As Boolean
        Dim registry As GConfig = GDsn.Registry
        Dim saved As Boolean = registry.DeleteSection(Name) AndAlso registry.WriteInteger(Name, "Driver", Type) AndAlso
            registry.WriteString(Name, "DBQ", AccessDBQ) AndAlso registry.WriteString(Name, "Server", SQLServer) AndAlso registry.WriteString(Name, "Database", SQLDatabase)
        If Not saved AndAlso ShowError Then MsgBox("Cannot save the DSN " & Name, MsgBoxStyle.Exclamation)
        Return saved
    End Function

    Public Function Update(Optional ByVal ShowError As Boolean = False) As Boolean
        Return Save(ShowError)
    End Function

    Public Function AddNew(Optional ByVal ShowError As Boolean = False) As Boolean
        Return Save(ShowError)
    End Function

    Public Function Delete(Optional ByVal ShowError As Boolean = False) As Boolean
        Dim deleted As Boolean = GDsn.Registry.DeleteSection(Name)
        If Not deleted AndAlso ShowError Then MsgBox("Cannot delete the DSN " & Name, MsgBoxStyle.Exclamation)
        Return deleted
    End Function

    ''' <summary>
    ''' The file a DSN name opens: the kept DSN's, else GPath\DB\&lt;name&gt;.MDB. A full file name
    ''' names the file itself, as a connection without a DSN does.
    ''' </summary>
    Public Shared Function FileOf(ByVal Name As String) As String
        If IO.Path.IsPathRooted(Name.Replace("\"c, IO.Path.DirectorySeparatorChar)) Then Return Name
        Dim dsn As New GDsn()
        If dsn.Find(Name, EDBDriverType.GDBDRIVER_Access) OrElse dsn.Find(Name, EDBDriverType.GDBDRIVER_SQLServer) Then Return dsn.FileName
        Dim gb As GGBasic = New GBGlobal().GB
        Return gb.ConcatDirectoryFile(gb.GPath, "DB\" & Name & ".MDB")
    End Function
End Class
