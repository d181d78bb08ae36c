Public Module GDeclaration
    ''' <summary>The database engine a database runs on; it decides how values are written in SQL.</summary>
    Public Enum EDBDriverType
        GDBDRIVER_Access = 0
        GDBDRIVER_SQLServer = 1
        ' The other names the code gives the two engines.
        EDBAccess = GDBDRIVER_Access
        EDBD_MSACCESS = GDBDRIVER_Access
        EDRVAccess = GDBDRIVER_Access
        DRIVER_MS_ACCESS = GDBDRIVER_Access
        EDBSQLServer = GDBDRIVER_SQLServer
        SQLServerDriver = GDBDRIVER_SQLServer
        DRIVER_SQL_SERVER = GDBDRIVER_SQLServer
    End Enum

    ''' <summary>How serious an error is, from none to fatal.</summary>
    Public Enum EErrorLevel
        ENoError = 0
        ENotice = 1
        easy = 2
        ERLWarning = 3
        ALERT_MSGBOX = 4
        EError = 5
        ELError = 6
        ERROR_SystemError = 7
        Critical = 8
        ECRitical = 9
        ELFatal = 10
    End Enum

    ''' <summary>How a number is rounded to its precision.</summary>
    Public Enum ERoundDoubleMode
        Nearest = 0
        Up = 1
        Down = 2
    End Enum
End Module
