Imports GBasic

''' <summary>Hands out the one GGTransmission engine of the process.</summary>
Public Class GTGlobal
    Private Shared ReadOnly m_GT As New GGTransmission()

    Public ReadOnly Property GT() As GGTransmission
        Get
            Return m_GT
        End Get
    End Property
End Class

''' <summary>A cash state sent to the head office: the accounting position and date it was given.</summary>
Public Class GAccountState
    Public CompanyCode As New GBString()
    Public InternalRef As New GBString()
    Public PositionNumber As Integer
    Public AccountingDate As New GBDate()
End Class

''' <summary>
''' The transmission engine: the local transmission database of the season,
''' GLocalPath\LocalDB\&lt;season&gt;\GTransmission.MDB, whose table AccountState keeps the cash
''' states sent to the head office.
''' </summary>
Public Class GGTransmission
    Private DB As SqlEngine.SqlDatabase

    Public Function Init() As Boolean
        Return ConnectDB()
    End Function

    Public Function ConnectDB() As Boolean
        Dim gb As GGBasic = New GBGlobal().GB
        DisconnectDB()
        Dim file As String = gb.ConcatDirectoryFile(gb.GLocalPath, "LocalDB\" & gb.ActiveSeasonCode & "\GTransmission.MDB")
        If Not IO.File.Exists(file) Then Return False
        DB = New SqlEngine.SqlDatabase(file)
        Return True
    End Function

    Public Sub DisconnectDB()
        If DB IsNot Nothing Then DB.Dispose()
        DB = Nothing
    End Sub

    ''' <summary>Reads the sent cash state of a company; False when it was not sent.</summary>
    Public Function FindAccountState(ByVal CompanyCode As GBString, ByVal InternalRef As GBString, ByRef AccountState As GAccountState) As Boolean
        If DB Is Nothing Then Return False
        Dim rows As DataTable = DB.Query("SELECT PositionNumber, AccountingDate FROM AccountState WHERE CompanyCode = @p0 AND InternalRef = @p1", CompanyCode.Value, InternalRef.Value)
        If rows.Rows.Count <> 1 Then Return False
        AccountState.CompanyCode.Value = CompanyCode.Value
        AccountState.InternalRef.Value = InternalRef.Value
        AccountState.PositionNumber = CInt(rows.Rows(0)("PositionNumber"))
        AccountState.AccountingDate.Value = CDate(rows.Rows(0)("AccountingDate"))
        Return True
    End Function
End Class
