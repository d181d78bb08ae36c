Imports GBasic

''' <summary>Hands out the one GGCardSystemEngine engine of the process.</summary>
Public Class GCSGlobal
    Private Shared ReadOnly m_GGCS As New GGCardSystemEngine()

    Public ReadOnly Property GGCS() As GGCardSystemEngine
        Get
            Return m_GGCS
        End Get
    End Property
End Class

''' <summary>
''' The card-system engine: the card systems (table CardSystem of the GGCardSystem database) of the
''' company of the connected cashier.
''' </summary>
Public Class GGCardSystemEngine
    Friend Const DSN As String = "GGCardSystem"

    Private m_DB As GMDB

    ''' <summary>The last error of the engine.</summary>
    Public ReadOnly Property [Error] As New GError()

    ''' <summary>The company whose card systems are found; set by InitAfterConnect.</summary>
    Public ReadOnly Property CompanyCode As String = ""

    ''' <summary>True while the card-system database is open (after Init).</summary>
    Public ReadOnly Property IsConnected As Boolean
        Get
            Return m_DB IsNot Nothing
        End Get
    End Property

    ''' <summary>Opens the card-system database; False, with Error set, when it can't.</summary>
    Public Function Init() As Boolean
        If m_DB IsNot Nothing Then m_DB.Dispose()
        m_DB = New GMDB()
        If m_DB.Init(DSN) Then Return True
        m_DB = Nothing
        [Error].InitWithString("Cannot open the card-system database", EErrorLevel.EError, "GGCardSystemEngine", "Init", DSN, "", 0, "")
        Return False
    End Function

    ''' <summary>Takes the company of the cashier who connected.</summary>
    Public Sub InitAfterConnect(ByVal Cashier As GData.GCashier)
        _CompanyCode = Cashier.CompanyCode.Value
    End Sub

    ''' <summary>The card system of a code; False, with Error set, when the company has none.</summary>
    Public Function GetCardSystemComponent(ByVal Code As GDeclaration.ECardSystem, ByRef CardSystem As GCardSystem) As Boolean
        Dim found As List(Of GCardSystem) = Find("Code = @p1", CInt(Code))
        If found.Count = 0 Then
            [Error].InitWithString("Card system not found", EErrorLevel.EError, "GGCardSystemEngine", "GetCardSystemComponent", CompanyCode & " " & CInt(Code), "", 0, "")
            Return False
        End If
        CardSystem = found(0)
        Return True
    End Function

    ''' <summary>The card systems of a usage (see the table CardSystem), by code.</summary>
    Public Function FindCardSystems(ByVal Usage As Integer) As List(Of GCardSystem)
        Return Find("Usage = @p1", Usage)
    End Function

    Private Function Find(ByVal Condition As String, ByVal Value As Integer) As List(Of GCardSystem)
        Dim result As New List(Of GCardSystem)
        Dim rows As DataTable = Nothing
        If m_DB Is Nothing OrElse Not m_DB.ExecuteQueryWithResultNoNbr("SELECT * FROM CardSystem WHERE CompanyCode = @p0 AND " & Condition & " ORDER BY Code", rows, CompanyCode, Value) Then Return result
        For Each row As DataRow In rows.Rows
            Dim cardSystem As New GCardSystem()
            cardSystem.Load(row)
            result.Add(cardSystem)
        Next
        Return result
    End Function
End Class
