Public Module GDeclaration
    ''' <summary>
    ''' The database engine a database runs on; it decides how values are written in SQL. The
    ''' database window keeps these numbers as the item data of its type list (0: none chosen).
    ''' </summary>
    Public Enum EDBDriverType
        GDBDRIVER_Access = 1
        GDBDRIVER_SQLServer = 2
        ' The other names the code gives the two engines.
        EDBAccess = GDBDRIVER_Access
        EDBD_MSACCESS = GDBDRIVER_Access
        EDRVAccess = GDBDRIVER_Access
        DRIVER_MS_ACCESS = GDBDRIVER_Access
        EDBSQLServer = GDBDRIVER_SQLServer
        SQLServerDriver = GDBDRIVER_SQLServer
        DRIVER_SQL_SERVER = GDBDRIVER_SQLServer
    End Enum

    ''' <summary>How much a zip archive is compressed.</summary>
    Public Enum EZipFactor
        EZF_none = 0
        EZF_fast = 1
        Normal = 6
        EZF_optimum = 9
    End Enum

    Public Enum HKEY_REGISTRY
        HKEY_CURRENT_USER = 1
        HKEY_LOCAL_MACHINE = 2
    End Enum

    ''' <summary>
    ''' Who runs a database job: the admin component (creating a database of its own) or the
    ''' library of another component whose database is set up through the admin's windows.
    ''' </summary>
    Public Enum EDBJob
        EJAdmin = 0
        EDBJCreate = EJAdmin ' the name that ShowDBCreate gives the admin's own job
        EBExternal = 1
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
