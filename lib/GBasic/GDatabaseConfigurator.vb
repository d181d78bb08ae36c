''' <summary>
''' The settings of a library's databases that the database settings window reads: the DSN of a
''' company's database, the SQL Server database and file names, its creation and transfer scripts.
''' </summary>
Public Interface IDatabaseConfigurator
    Function GetDSN(ByVal CompanyCode As String) As GDsn
    ReadOnly Property HasPhotoPath As Boolean
    Function SQLServerDBName(ByVal CompanyCode As String) As String
    Function SQLServerFileName(ByVal CompanyCode As String, ByVal SeasonCode As String) As String
    ReadOnly Property ScriptName As String
    ReadOnly Property DataTransfertScriptName As String
    ReadOnly Property JobType As EDBJob
End Interface

''' <summary>
''' The settings of the databases of a library that keeps every company in the one database of its
''' DSN (an Access file unless the DSN is kept as a SQL Server one; the SQL Server database is named
''' after the DSN). The client database also keeps the folder of the clients' photos (HasPhotoPath).
''' </summary>
Public Class GDsnDatabaseConfigurator
    Implements IDatabaseConfigurator
    Private ReadOnly m_Dsn As String

    Public Sub New(ByVal Dsn As String, Optional ByVal HasPhotoPath As Boolean = False)
        m_Dsn = Dsn
        Me.HasPhotoPath = HasPhotoPath
    End Sub

    ''' <summary>The DSN kept under the name, else the Access file it names; Nothing when that file is not there.</summary>
    Public Overridable Function GetDSN(ByVal CompanyCode As String) As GDsn Implements IDatabaseConfigurator.GetDSN
        Dim dsn As New GDsn()
        If dsn.Find(m_Dsn, EDBDriverType.GDBDRIVER_Access) OrElse dsn.Find(m_Dsn, EDBDriverType.GDBDRIVER_SQLServer) Then Return dsn
        If Not File.Exists(GDsn.FileOf(m_Dsn)) Then Return Nothing
        Return GDsn.MakeDsnAccess(m_Dsn, GDsn.FileOf(m_Dsn))
    End Function

    Public ReadOnly Property HasPhotoPath As Boolean Implements IDatabaseConfigurator.HasPhotoPath

    Public Overridable Function SQLServerDBName(ByVal CompanyCode As String) As String Implements IDatabaseConfigurator.SQLServerDBName
        Return m_Dsn
    End Function

    Public Function SQLServerFileName(ByVal CompanyCode As String, ByVal SeasonCode As String) As String Implements IDatabaseConfigurator.SQLServerFileName
        Return SQLServerDBName(CompanyCode) & If(SeasonCode = "", "", "_" & SeasonCode)
    End Function

    Public ReadOnly Property ScriptName As String Implements IDatabaseConfigurator.ScriptName
        Get
            Return m_Dsn & ".jpa"
        End Get
    End Property

    Public ReadOnly Property DataTransfertScriptName As String Implements IDatabaseConfigurator.DataTransfertScriptName
        Get
            Return m_Dsn & ".G7"
        End Get
    End Property

    Public Overridable ReadOnly Property JobType As EDBJob Implements IDatabaseConfigurator.JobType
        Get
            Return EDBJob.EBExternal
        End Get
    End Property
End Class
