Imports GBasic

''' <summary>Hands out the one GGData engine of the process.</summary>
Public Class GDGlobal
    Private Shared ReadOnly m_GD As New GGData()

    Public ReadOnly Property GD() As GGData
        Get
            Return m_GD
        End Get
    End Property
End Class

''' <summary>
''' The data engine: the data database (the DSN named in GPath\Ini\GData.ini, GData by default, an
''' SQLite file GPath\DB\GData.MDB), its configuration and currencies, the lookups of its entities,
''' and the values that the printing formats print (the *ToEdit members, set by the sale till
''' before GPrintingFormat.PrepareToEdit lays out a request).
''' </summary>
Partial Public Class GGData
    Friend DB As GMDB

    ''' <summary>The last error of the engine.</summary>
    Public ReadOnly Property [Error] As New GError()

    Private m_DSN As String = "GData"
    Private m_NumberOfCompany As Integer
    Private m_MainCurrency As GCurrency
    Private m_SecondCurrency As GCurrency
    Private m_EuroCurrency As GCurrency

    ''' <summary>The DSN of the data database.</summary>
    Public ReadOnly Property DSN As String
        Get
            Return m_DSN
        End Get
    End Property

    ''' <summary>The folder of the files that the stations share (photos, the shared databases); GB.GSharedPath until the admin tool sets it.</summary>
    Public Property GSharedPath As String = ""

    ''' <summary>The season and sale settings (table Config).</summary>
    Public ReadOnly Property GDConfig As New GDConfig()

    Public ReadOnly Property MainCurrency As GCurrency
        Get
            Return m_MainCurrency
        End Get
    End Property

    ''' <summary>The currency shown beside the main one; Nothing when there is none.</summary>
    Public ReadOnly Property SecondCurrency As GCurrency
        Get
            Return m_SecondCurrency
        End Get
    End Property

    ''' <summary>The euro, which currencies of type ECTWithEuro are shown in; Nothing when not configured.</summary>
    Public ReadOnly Property EuroCurrency As GCurrency
        Get
            Return m_EuroCurrency
        End Get
    End Property

    ''' <summary>The number of companies in the data.</summary>
    Public ReadOnly Property NumberOfCompany As Integer
        Get
            Return m_NumberOfCompany
        End Get
    End Property
    ''' <summary>The first company of the data (the only one when NumberOfCompany is 1).</summary>
    Public ReadOnly Property CompanyCode As New GBString()
    ''' <summary>The price group that is never offered for sale.</summary>
    Public ReadOnly Property ReservedPriceGroup As New GBString()
    ''' <summary>The support code that stands for any support when a printing format is looked up.</summary>
    Public ReadOnly Property UndefinedSupport As New GBString()

    ''' <summary>The bed-day contracts, read from the same database.</summary>
    Public ReadOnly Property GDCBedDay As New GDCBedDay.GGDCBedDay()
    ''' <summary>The flight-reservation, commercial, flight-ticket and ride contracts, read from the same database.</summary>
    Public ReadOnly Property GDCReservation As New GDCReservation.GGDCReservation()
    Public ReadOnly Property GDCComm As New GDCComm.GGDCComm()
    Public ReadOnly Property GDCB As New GDCComm.GGDCComm("ContractFlightTicket")
    Public ReadOnly Property GDCRide As New GDCComm.GGDCComm("ContractRide")

    Friend Shared ReadOnly Property GB() As GGBasic
        Get
            Return New GBGlobal().GB
        End Get
    End Property

    ''' <summary>The one engine, for the entity classes.</summary>
    Friend Shared ReadOnly Property GD() As GGData
        Get
            Return New GDGlobal().GD
        End Get
    End Property

    ''' <summary>
    ''' Opens the data database and reads its configuration: the season, the currencies, the
    ''' companies. False, with Error set, when the database or its configuration can't be read.
    ''' </summary>
    Public Function Init() As Boolean
        If Open() Then Return True
        GB.ErrorInitMessage([Error].message.Message, "GGData", "Init", [Error].Info)
        Return False
    End Function

    Private Function Open() As Boolean
        Dim config As New GConfig()
        Dim dsnName As String = ""
        config.Init(GB.ConcatDirectoryFile(GB.GPath, "INI\GData.ini"))
        config.ReadString("Database", "GData", "GData", dsnName, False)
        If dsnName <> "" Then m_DSN = dsnName
        If GSharedPath = "" Then GSharedPath = GB.GSharedPath
        If Not ConnectDB() Then Return False
        GViewSupport.m_ViewPermissionSupports = Nothing ' read again from the data opened

        Dim rows As DataTable = Query("GGData", "Init", "SELECT Code FROM Company ORDER BY Code")
        If rows Is Nothing Then Return False
        m_NumberOfCompany = rows.Rows.Count
        CompanyCode.Value = If(m_NumberOfCompany = 0, "", GBString.ConvertFromSQL(rows.Rows(0)("Code")))

        If Not GDConfig.Find() Then Return False
        ReservedPriceGroup.Value = GDConfig.ReservedPriceGroup.Value
        m_MainCurrency = New GCurrency()
        If Not FindCurrency(GDConfig.MainCurrency_CompanyCode, GDConfig.MainCurrency_Code, m_MainCurrency) Then Return False
        m_SecondCurrency = Nothing
        If GDConfig.SecondCurrency_Code.Value <> "" Then
            m_SecondCurrency = New GCurrency()
            If Not FindCurrency(GDConfig.MainCurrency_CompanyCode, GDConfig.SecondCurrency_Code, m_SecondCurrency) Then Return False
        End If
        m_EuroCurrency = Nothing
        If GDConfig.EuroCurrency_Code.Value <> "" Then
            m_EuroCurrency = New GCurrency()
            If Not FindCurrency(GDConfig.MainCurrency_CompanyCode, GDConfig.EuroCurrency_Code, m_EuroCurrency) Then Return False
        End If
        Return GDCBedDay.Init(DSN) AndAlso GDCReservation.Init(DSN) AndAlso GDCComm.Init(DSN) AndAlso GDCB.Init(DSN) AndAlso GDCRide.Init(DSN)
    End Function

    ''' <summary>Opens the data database; the admin tool closes it while it moves the files.</summary>
    Public Function ConnectDB() As Boolean
        DisconnectDB()
        DB = New GMDB()
        If DB.Init(DSN) Then Return True
        [Error].InitWithString("Cannot open the data database", EErrorLevel.Critical, "GGData", "ConnectDB", DSN, "", 0, "")
        DB = Nothing
        Return False
    End Function

    Public Sub DisconnectDB()
        If DB IsNot Nothing Then DB.Dispose()
        DB = Nothing
    End Sub

    ''' <summary>The engine the database runs on, which decides how values are written in SQL.</summary>
    Public ReadOnly Property BaseType As EDBDriverType
        Get
            Return If(DB Is Nothing, EDBDriverType.GDBDRIVER_Access, DB.BaseType)
        End Get
    End Property

    ''' <summary>Runs a query; Result reads its rows and Number gets how many there are.</summary>
    Public Function ExecuteQueryWithResult(ByVal Sql As String, ByRef Result As GMDBResultSet, ByRef Number As Integer) As Boolean
        If DB IsNot Nothing AndAlso DB.ExecuteQueryWithResult(Sql, Result, Number) Then Return True
        [Error].InitWithString("Query failed", EErrorLevel.EError, "GGData", "ExecuteQueryWithResult", Sql, "", 0, "")
        Return False
    End Function

    ''' <summary>Runs a query; Result reads its rows.</summary>
    Public Function ExecuteQueryWithResultNoNbr(ByVal Sql As String, ByRef Result As GMDBResultSet) As Boolean
        If DB IsNot Nothing AndAlso DB.ExecuteQueryWithResultNoNbr(Sql, Result) Then Return True
        [Error].InitWithString("Query failed", EErrorLevel.EError, "GGData", "ExecuteQueryWithResultNoNbr", Sql, "", 0, "")
        Return False
    End Function

    ''' <summary>Runs a query whose values are @p0, @p1, ...; Nothing, with Error set, when it fails.</summary>
    Friend Function Query(ByVal [Class] As String, ByVal Method As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        Dim rows As DataTable = Nothing
        If DB IsNot Nothing AndAlso DB.ExecuteQueryWithResultNoNbr(Sql, rows, Values) Then Return rows
        [Error].InitWithString("Cannot read the data database", EErrorLevel.EError, [Class], Method, Sql, "", 0, "")
        Return Nothing
    End Function

    ''' <summary>
    ''' The first row of a query; Nothing when there is none, with Error telling that What (for
    ''' example "Ticket ABC") was not found.
    ''' <summary>
    ''' Fills Entity (made when Nothing) from the first row of a query; False, with Error set, when
    ''' there is none.
    ''' </summary>
    Friend Function FindInto(Of T As {Class, IDataRowEntity, New})(ByRef Entity As T, ByVal Method As String, ByVal What As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As Boolean
        Dim row As DataRow = FindRow("GGData", Method, What, Sql, Values)
        If row Is Nothing Then Return False
        If Entity Is Nothing Then Entity = New T()
        Entity.Load(row)
        Return True
    End Function

    ''' </summary>
    Friend Function FindRow(ByVal [Class] As String, ByVal Method As String, ByVal What As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As DataRow
        Dim rows As DataTable = Query([Class], Method, Sql, Values)
        If rows Is Nothing Then Return Nothing
        If rows.Rows.Count = 0 Then
            [Error].InitWithString(What & " not found", EErrorLevel.EError, [Class], Method, What, "", 0, "")
            Return Nothing
        End If
        Return rows.Rows(0)
    End Function

    ''' <summary>Runs a statement whose values are @p0, @p1, ...; False, with Error set, when it fails.</summary>
    Friend Function Execute(ByVal [Class] As String, ByVal Method As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As Boolean
        If DB IsNot Nothing AndAlso DB.ExecuteQuery(Sql, Values) Then Return True
        [Error].InitWithString("Cannot write the data database", EErrorLevel.EError, [Class], Method, Sql, "", 0, "")
        Return False
    End Function

    ''' <summary>A date as the database keeps it, for a query parameter.</summary>
    Friend Shared Function DateParameter(ByVal Value As Date) As String
        Return Value.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The text of a GBString that may be Nothing.</summary>
    Friend Shared Function Text(ByVal Value As GBString) As String
        Return If(Value Is Nothing, "", If(Value.Value, ""))
    End Function

    ''' <summary>The lock key of this computer, "" when it has none.</summary>
    Friend Shared Function StationLockKey() As String
        Dim key As String = ""
        If Not GB.LockKey(key) Then key = ""
        Return key
    End Function
End Class

''' <summary>An entity that the engine's lookups fill from a row of its table.</summary>
Friend Interface IDataRowEntity
    Sub Load(ByVal Row As DataRow)
End Interface
