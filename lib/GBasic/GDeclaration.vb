Public Module GDeclaration
    ''' <summary>The database engine a database runs on; it decides how values are written in SQL.</summary>
    Public Enum EDBDriverType
        GDBDRIVER_Access = 0
        GDBDRIVER_SQLServer = 1
    End Enum
End Module
