Imports GBasic

''' <summary>
''' An access control: the gates' server that holds the permissions sold on the data carriers
''' (cards, tickets), which the sale asks about and changes. Its server is stood in for by the
''' GSDControl database; the features it supports and whether its server is online are read there.
''' </summary>
Public Class GAccessControl
    ''' <summary>The DSN of the access-control database.</summary>
    Friend Const DSN As String = "GSDControl"

    ''' <summary>How an access control, or one of its permissions, counts what it grants.</summary>
    Public Enum AccessControlTypeEnum
        ''' <summary>No access control.</summary>
        None = 0
        ''' <summary>Access by validity days.</summary>
        AccessControl = 1
        ''' <summary>A credit of hours.</summary>
        ACHour = 2
        ''' <summary>A credit of passages.</summary>
        ACCount = 3
    End Enum

    ''' <summary>What an access control may support; the table AccessControl lists them by name.</summary>
    Public Enum AccessControlFeaturesEnum
        ''' <summary>The server is asked at start-up and may be under maintenance.</summary>
        ServerOnline = 0
        ''' <summary>A reloaded contract is linked with the card's personalisation.</summary>
        ELinkContractWithPerso = 1
        ''' <summary>Permissions are also sold on barcode tickets, cancelled on the server.</summary>
        BarcodeTicket = 2
        ''' <summary>Cancellations are checked against the permission's ids.</summary>
        Security = 3
    End Enum

    Private Shared m_CurrentAccessControl As GAccessControl

    Private m_DB As GMDB
    Private ReadOnly m_Features As New List(Of AccessControlFeaturesEnum)

    Public ReadOnly Property Code As String
    Public ReadOnly Property Label As String
    Public ReadOnly Property ControlType As AccessControlTypeEnum
    ''' <summary>See GGSDControl.MoreInfoPhotoControl.</summary>
    Public ReadOnly Property MoreInfoPhotoControl As String

    ''' <summary>True after a successful Connect, until the server is found offline or the database is closed.</summary>
    Public ReadOnly Property IsConnected As Boolean

    Friend Sub New(ByVal Row As DataRow, ByVal DB As GMDB)
        m_DB = DB
        Code = GBString.ConvertFromSQL(Row("Code"))
        Label = GBString.ConvertFromSQL(Row("Label"))
        ControlType = CType(CInt(If(GBConvert.FieldValue(Row("ControlType")), 0)), AccessControlTypeEnum)
        MoreInfoPhotoControl = GBString.ConvertFromSQL(Row("MoreInfoPhotoControl"))
        For Each name As String In GBString.ConvertFromSQL(Row("Features")).Split(","c)
            Dim feature As AccessControlFeaturesEnum
            If [Enum].TryParse(name.Trim(), True, feature) Then m_Features.Add(feature)
        Next
    End Sub

    ''' <summary>The access control of the installation (set up by GGSDC.Init); Nothing when it has none.</summary>
    Public Shared Property CurrentAccessControl As GAccessControl
        Get
            Return m_CurrentAccessControl
        End Get
        Friend Set(ByVal value As GAccessControl)
            m_CurrentAccessControl = value
        End Set
    End Property

    ''' <summary>The type of the current access control; None when there is none.</summary>
    Public Shared ReadOnly Property CurrentAccessControlType As AccessControlTypeEnum
        Get
            Return If(m_CurrentAccessControl Is Nothing, AccessControlTypeEnum.None, m_CurrentAccessControl.ControlType)
        End Get
    End Property

    ''' <summary>
    ''' True when the ticket (company, code and usage) is under the current access control, so
    ''' that its sale gives a permission; False with no access control.
    ''' </summary>
    Public Shared Function IsTicketControlled(ByVal Ticket As GTicketCodeUsage) As Boolean
        If m_CurrentAccessControl Is Nothing Then Return False
        Dim rows As DataTable = m_CurrentAccessControl.Query("SELECT TicketCode FROM ControlledTicket WHERE CompanyCode = @p0 AND TicketCode = @p1 AND (Usage = 0 OR Usage = @p2)", Ticket.CompanyCode, Ticket.Code, Ticket.Usage)
        Return rows IsNot Nothing AndAlso rows.Rows.Count > 0
    End Function

    Public Function IsAccessControlFeatureSupported(ByVal Feature As AccessControlFeaturesEnum) As Boolean
        Return m_Features.Contains(Feature)
    End Function

    ''' <summary>Runs a query on the server; Nothing when it fails or the database is closed.</summary>
    Friend Function Query(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        Dim rows As DataTable = Nothing
        If m_DB Is Nothing OrElse Not m_DB.ExecuteQueryWithResultNoNbr(Sql, rows, Values) Then Return Nothing
        Return rows
    End Function

    ''' <summary>Runs a statement on the server; False when it fails or the database is closed.</summary>
    Friend Function Execute(ByVal Sql As String, ByVal ParamArray Values() As Object) As Boolean
        Return m_DB IsNot Nothing AndAlso m_DB.ExecuteQuery(Sql, Values)
    End Function

    ''' <summary>A failed answer of the server; the error goes to GB.Error, where the sale screens read it.</summary>
    Private Function Failure(ByVal Method As String, ByVal Message As String, ByVal Info As String) As ValidationView
        Call New GBGlobal().GB.Error.InitWithString(Message, EErrorLevel.EError, "GAccessControl", Method, Info, "", 0, "")
        Return New ValidationView(False, Message)
    End Function

    ''' <summary>
    ''' Asks the server whether it is online for the company: False, with GB.Error set, when its
    ''' database is closed or it is under maintenance.
    ''' </summary>
    Public Function CheckOnlineServer(ByVal CompanyCode As String) As ValidationView
        Dim rows As DataTable = Query("SELECT ServerOnline FROM AccessControl WHERE Code = @p0", Code)
        If rows Is Nothing OrElse rows.Rows.Count = 0 Then
            _IsConnected = False
            Return Failure("CheckOnlineServer", "The access-control server does not answer", Label & " (" & CompanyCode & ")")
        End If
        If Not CBool(If(GBConvert.FieldValue(rows.Rows(0)("ServerOnline")), False)) Then
            _IsConnected = False
            Return Failure("CheckOnlineServer", "The access-control server is under maintenance", Label & " (" & CompanyCode & ")")
        End If
        Return New ValidationView(True, "")
    End Function

    ''' <summary>
    ''' Connects to the server for a company: its database is opened again when closed, the server
    ''' must be online and know the company.
    ''' </summary>
    Public Function Connect(ByVal CompanyCode As String) As ValidationView
        If m_DB Is Nothing Then ConnectDB()
        Dim online As ValidationView = CheckOnlineServer(CompanyCode)
        If Not online.Value Then Return online
        Dim rows As DataTable = Query("SELECT CompanyCode FROM AccessControlCompany WHERE CompanyCode = @p0", CompanyCode)
        If rows Is Nothing OrElse rows.Rows.Count = 0 Then
            _IsConnected = False
            Return Failure("Connect", "The access-control server does not know the company", CompanyCode)
        End If
        _IsConnected = True
        Return New ValidationView(True, "")
    End Function

    ''' <summary>True when the server knows the company (table AccessControlCompany).</summary>
    Public Function KnowsCompany(ByVal CompanyCode As String) As Boolean
        Dim rows As DataTable = Query("SELECT CompanyCode FROM AccessControlCompany WHERE CompanyCode = @p0", CompanyCode)
        Return rows IsNot Nothing AndAlso rows.Rows.Count > 0
    End Function

    ''' <summary>Opens the server's database again, after DisconnectDB.</summary>
    Public Sub ConnectDB()
        If m_DB IsNot Nothing Then Return
        Dim db As New GMDB()
        If db.Init(DSN) Then m_DB = db
    End Sub

    ''' <summary>Closes the server's database, so that its file can be moved.</summary>
    Public Sub DisconnectDB()
        If m_DB IsNot Nothing Then m_DB.Dispose()
        m_DB = Nothing
        _IsConnected = False
    End Sub

    ''' <summary>The valid permissions of a company on a data carrier, in the order of their start.</summary>
    Public Function FindPermissions(ByVal CompanyCode As String, ByVal DataCarrierId As DataCarrierIdView) As GPermissionCollection
        Dim result As New GPermissionCollection()
        Dim rows As DataTable = Query("SELECT * FROM Permission WHERE CompanyCode = @p0 AND ChipType = @p1 AND ChipId = @p2 AND Status = 0 ORDER BY StartValidityDate, Id", CompanyCode, DataCarrierId.ChipType, DataCarrierId.Id)
        If rows Is Nothing Then Return result
        For Each row As DataRow In rows.Rows
            Dim permission As New PermissionView()
            permission.Load(row)
            result.Add(permission)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Cancels a permission on the server (a barcode ticket taken back): the gates refuse it until
    ''' its end of validity.
    ''' </summary>
    Public Function CancelPermission(ByVal CompanyCode As String, ByVal Permission As PermissionView) As ValidationView
        Dim rows As DataTable = Query("SELECT Id FROM Permission WHERE CompanyCode = @p0 AND Id = @p1 AND Status = 0", CompanyCode, Permission.Id)
        If rows Is Nothing OrElse rows.Rows.Count = 0 Then Return Failure("CancelPermission", "Permission not found", Permission.Id)
        If Not Execute("UPDATE Permission SET Status = 1, CancelledUntil = EndValidityDate WHERE CompanyCode = @p0 AND Id = @p1", CompanyCode, Permission.Id) Then
            Return Failure("CancelPermission", "The permission could not be cancelled", Permission.Id)
        End If
        Return New ValidationView(True, "")
    End Function

    ''' <summary>
    ''' Cancels the valid permissions of a data carrier that come from an order line ("" for any):
    ''' the gates refuse them until Validity. False when it has none.
    ''' </summary>
    Public Function CancelPermissionById(ByVal CompanyCode As String, ByVal DataCarrierId As DataCarrierIdView, ByVal OrderItemId As String, ByVal Validity As Date) As ValidationView
        Const Where As String = " WHERE CompanyCode = @p0 AND ChipType = @p1 AND ChipId = @p2 AND (@p3 = '' OR OrderItemId = @p3) AND Status = 0"
        Dim rows As DataTable = Query("SELECT Id FROM Permission" & Where, CompanyCode, DataCarrierId.ChipType, DataCarrierId.Id, If(OrderItemId, ""))
        If rows Is Nothing OrElse rows.Rows.Count = 0 Then Return Failure("CancelPermissionById", "Permission not found", DataCarrierId.ToString() & " " & OrderItemId)
        If Not Execute("UPDATE Permission SET Status = 1, CancelledUntil = @p4" & Where, CompanyCode, DataCarrierId.ChipType, DataCarrierId.Id, If(OrderItemId, ""), Validity.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)) Then
            Return Failure("CancelPermissionById", "The permission could not be cancelled", DataCarrierId.ToString())
        End If
        Return New ValidationView(True, "")
    End Function

    ''' <summary>The passages the gates recorded for a chip, the latest first (PassageDate, Gate, PermissionId).</summary>
    Public Function FindPassages(ByVal CompanyCode As String, ByVal ChipId As String) As DataTable
        Return If(Query("SELECT PassageDate, Gate, PermissionId FROM Passage WHERE CompanyCode = @p0 AND ChipId = @p1 ORDER BY PassageDate DESC", CompanyCode, ChipId), New DataTable())
    End Function

    ''' <summary>The data carriers the gates refuse (ChipType, ChipId, BlockedDate, Reason).</summary>
    Public Function FindBlockedDataCarriers(ByVal CompanyCode As String) As DataTable
        Return If(Query("SELECT ChipType, ChipId, BlockedDate, Reason FROM BlockedDataCarrier WHERE CompanyCode = @p0 ORDER BY BlockedDate DESC", CompanyCode), New DataTable())
    End Function

    ''' <summary>Makes the gates refuse a data carrier (a lost or stolen card).</summary>
    Public Function BlockDataCarrier(ByVal CompanyCode As String, ByVal DataCarrierId As DataCarrierIdView, ByVal Reason As String) As ValidationView
        UnblockDataCarrier(CompanyCode, DataCarrierId)
        If Not Execute("INSERT INTO BlockedDataCarrier (CompanyCode, ChipType, ChipId, BlockedDate, Reason) VALUES (@p0, @p1, @p2, @p3, @p4)", CompanyCode, DataCarrierId.ChipType, DataCarrierId.Id, Now.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture), Reason) Then
            Return Failure("BlockDataCarrier", "The card could not be blocked", DataCarrierId.ToString())
        End If
        Return New ValidationView(True, "")
    End Function

    ''' <summary>Lets the gates accept a blocked data carrier again.</summary>
    Public Function UnblockDataCarrier(ByVal CompanyCode As String, ByVal DataCarrierId As DataCarrierIdView) As ValidationView
        If Not Execute("DELETE FROM BlockedDataCarrier WHERE CompanyCode = @p0 AND ChipType = @p1 AND ChipId = @p2", CompanyCode, DataCarrierId.ChipType, DataCarrierId.Id) Then
            Return Failure("UnblockDataCarrier", "The card could not be unblocked", DataCarrierId.ToString())
        End If
        Return New ValidationView(True, "")
    End Function
End Class
