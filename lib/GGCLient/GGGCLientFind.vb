Imports GBasic

''' <summary>
''' The lookups of the client engine: clients, families and cards, the extra information filled
''' from the client, the orders and payment orders of the windows, and the upkeep of the server's
''' data. Each FindX reads into the object given, filled in place (or made when it is Nothing);
''' False, with Error set, when it is not found.
''' </summary>
Partial Public Class GGGCLient
    Private m_MoreInfos As Queue(Of DataRow)

    Public Function FindClient(ByVal CompanyCode As GBString, ByVal ClientCode As GBString, ByRef Client As GClient) As Boolean
        Dim row As DataRow = FindRow("GGGCLient", "FindClient", "Client " & Text(ClientCode), "SELECT * FROM Client WHERE CompanyCode = @p0 AND Code = @p1", Text(CompanyCode), Text(ClientCode))
        If row Is Nothing Then Return False
        If Client Is Nothing Then Client = New GClient()
        Client.Load(row)
        Return True
    End Function

    Public Function FindFamily(ByVal CompanyCode As GBString, ByVal FamilyCode As GBString, ByRef Family As GFamily) As Boolean
        Dim row As DataRow = FindRow("GGGCLient", "FindFamily", "Family " & Text(FamilyCode), "SELECT * FROM Family WHERE CompanyCode = @p0 AND Code = @p1", Text(CompanyCode), Text(FamilyCode))
        If row Is Nothing Then Return False
        If Family Is Nothing Then Family = New GFamily()
        Family.Load(row)
        Return True
    End Function

    ''' <summary>
    ''' The clients of a company whose code, name, surname, town or card number holds SearchText (all of
    ''' them when Text is empty), by surname and name; with FamilyOnly, those of a family alone.
    ''' </summary>
    Public Function FindClients(ByVal CompanyCode As GBString, ByVal SearchText As String, ByVal FamilyOnly As Boolean) As GGenericCollection(Of GClient)
        Dim result As New GGenericCollection(Of GClient)
        Dim pattern As String = "%" & If(SearchText, "").Trim() & "%"
        Dim rows As DataTable = Query("GGGCLient", "FindClients", "SELECT * FROM Client WHERE CompanyCode = @p0 AND (Code LIKE @p1 OR Name LIKE @p1 OR SurName LIKE @p1 OR Town LIKE @p1 OR Code IN (SELECT Client_Code FROM BadgeHisto WHERE CompanyCode = @p0 AND NumBadge LIKE @p1)) AND (@p2 = 0 OR Family_Code <> '') ORDER BY SurName, Name, Code",
            Text(CompanyCode), pattern, If(FamilyOnly, 1, 0))
        If rows Is Nothing Then Return result
        For Each row As DataRow In rows.Rows
            Dim client As New GClient()
            client.Load(row)
            result.Add(client)
        Next
        Return result
    End Function

    ''' <summary>The newest card of a number (of a client, when ClientCode is not empty); with OnlyValid, the newest valid one.</summary>
    Private Function FindBadgeHisto(ByVal Method As String, ByVal CompanyCode As GBString, ByVal SerialNumber As GBString, ByVal ClientCode As String, ByVal OnlyValid As Boolean, ByRef BadgeHisto As GBadgeHisto) As Boolean
        Dim row As DataRow = FindRow("GGGCLient", Method, If(OnlyValid, "Valid card ", "Card ") & Text(SerialNumber),
            "SELECT * FROM BadgeHisto WHERE CompanyCode = @p0 AND NumBadge = @p1 AND (@p2 = '' OR Client_Code = @p2)" & ValidCardCondition(OnlyValid, "@p3") & " ORDER BY CreationDate DESC",
            Text(CompanyCode), Text(SerialNumber), ClientCode, TodayParameter())
        If row Is Nothing Then Return False
        If BadgeHisto Is Nothing Then BadgeHisto = New GBadgeHisto()
        BadgeHisto.Load(row)
        Return True
    End Function

    ''' <summary>The condition of a valid card (not blocked, not expired on the day of the parameter DayParameter), when OnlyValid.</summary>
    Private Shared Function ValidCardCondition(ByVal OnlyValid As Boolean, ByVal DayParameter As String) As String
        Return If(OnlyValid, " AND Valid <> 0 AND (EndValidityDate IS NULL OR EndValidityDate >= " & DayParameter & ")", "")
    End Function

    Private Shared Function TodayParameter() As String
        Return Today.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The card of a number (the newest row of it); with OnlyValid, only a valid card.</summary>
    Public Function FindBadgeHistoFromSerialNumber(ByVal CompanyCode As GBString, ByVal SerialNumber As GBString, ByVal OnlyValid As Boolean, ByRef BadgeHisto As GBadgeHisto) As Boolean
        Return FindBadgeHisto("FindBadgeHistoFromSerialNumber", CompanyCode, SerialNumber, "", OnlyValid, BadgeHisto)
    End Function

    ''' <summary>The card of a number handed to a client (any client when ClientCode is empty); with OnlyValid, only a valid card.</summary>
    Public Function FindBadgeHistoFromClientAndSerialNumber(ByVal CompanyCode As GBString, ByVal SerialNumber As GBString, ByVal ClientCode As GBString, ByVal OnlyValid As Boolean, ByRef BadgeHisto As GBadgeHisto) As Boolean
        Return FindBadgeHisto("FindBadgeHistoFromClientAndSerialNumber", CompanyCode, SerialNumber, Text(ClientCode), OnlyValid, BadgeHisto)
    End Function

    ''' <summary>The code of the client who holds the card of a number; with OnlyValid, only through a valid card.</summary>
    Public Function FindClientFromSerialNumber(ByVal CompanyCode As GBString, ByVal SerialNumber As GBString, ByRef ClientCode As GBString, ByVal OnlyValid As Boolean) As Boolean
        Dim badge As GBadgeHisto = Nothing
        If Not FindBadgeHisto("FindClientFromSerialNumber", CompanyCode, SerialNumber, "", OnlyValid, badge) Then Return False
        If ClientCode Is Nothing Then ClientCode = New GBString()
        ClientCode.Value = badge.Client_Code.Value
        Return True
    End Function

    ''' <summary>The number of the newest card of a client; with OnlyValid, of his newest valid card.</summary>
    Public Function FindSerialNumberFromClient(ByVal CompanyCode As GBString, ByVal ClientCode As GBString, ByVal OnlyValid As Boolean, ByRef SerialNumber As GBString) As Boolean
        Dim row As DataRow = FindRow("GGGCLient", "FindSerialNumberFromClient", If(OnlyValid, "Valid card of client ", "Card of client ") & Text(ClientCode),
            "SELECT NumBadge FROM BadgeHisto WHERE CompanyCode = @p0 AND Client_Code = @p1" & ValidCardCondition(OnlyValid, "@p2") & " ORDER BY CreationDate DESC",
            Text(CompanyCode), Text(ClientCode), TodayParameter())
        If row Is Nothing Then Return False
        If SerialNumber Is Nothing Then SerialNumber = New GBString()
        SerialNumber.Value = GBString.ConvertFromSQL(row("NumBadge"))
        Return True
    End Function

    ' ---- The extra information filled from the client ----

    ''' <summary>The first extra information of a company that is filled from the client; FindNextMoreInfoAutorised gives the next ones.</summary>
    Public Function FindFirstMoreInfoAutorised(ByVal CompanyCode As GBString, ByRef MoreInfoAutorised As GMoreInfoAutorised) As Boolean
        Dim rows As DataTable = Query("GGGCLient", "FindFirstMoreInfoAutorised", "SELECT * FROM MoreInfoAutorised WHERE CompanyCode = @p0 ORDER BY MoreInfo_Code", Text(CompanyCode))
        m_MoreInfos = If(rows Is Nothing, Nothing, New Queue(Of DataRow)(rows.Rows.Cast(Of DataRow)()))
        Return FindNextMoreInfoAutorised(MoreInfoAutorised)
    End Function

    ''' <summary>The next extra information of FindFirstMoreInfoAutorised (a new object each time); False after the last.</summary>
    Public Function FindNextMoreInfoAutorised(ByRef MoreInfoAutorised As GMoreInfoAutorised) As Boolean
        If m_MoreInfos Is Nothing OrElse m_MoreInfos.Count = 0 Then Return False
        MoreInfoAutorised = New GMoreInfoAutorised()
        MoreInfoAutorised.Load(m_MoreInfos.Dequeue())
        Return True
    End Function

    ''' <summary>The field of the client that the extra information MoreInfoCode is filled from; False when it is filled from none.</summary>
    Public Function FindInfoClientCorrespondToMI(ByVal CompanyCode As GBString, ByVal MoreInfoCode As GBString, ByRef InfoClient As EInfoClient) As Boolean
        Dim row As DataRow = FindRow("GGGCLient", "FindInfoClientCorrespondToMI", "Client field of more info " & Text(MoreInfoCode), "SELECT InfoClient FROM MoreInfoAutorised WHERE CompanyCode = @p0 AND MoreInfo_Code = @p1", Text(CompanyCode), Text(MoreInfoCode))
        If row Is Nothing Then Return False
        InfoClient = CType(CInt(GBConvert.FieldNumber(row("InfoClient"))), EInfoClient)
        Return True
    End Function

    ''' <summary>
    ''' The value that the extra information MoreInfoCode takes from the client of the sale: the
    ''' field it is filled from; for the photo, "PhotoClient" when the client has one. "" when the
    ''' sale has no client or the information is filled from no field.
    ''' </summary>
    Public Function SaveInfoClient(ByVal CompanyCode As GBString, ByVal MoreInfoCode As GBString) As String
        Dim infoClient As EInfoClient
        If Client Is Nothing OrElse Not FindInfoClientCorrespondToMI(CompanyCode, MoreInfoCode, infoClient) Then Return ""
        Return InfoClientValue(Client, infoClient)
    End Function

    ''' <summary>The value of a field of a client, as an extra information holds it.</summary>
    Public Function InfoClientValue(ByVal Client As GClient, ByVal InfoClient As EInfoClient) As String
        Select Case InfoClient
            Case EInfoClient.EICName : Return Client.Name.Value
            Case EInfoClient.EICSurName : Return Client.SurName.Value
            Case EInfoClient.EICAddress1 : Return Client.Address1.Value
            Case EInfoClient.EICAddress2 : Return Client.Address2.Value
            Case EInfoClient.EICAddress3 : Return Client.Address3.Value
            Case EInfoClient.EICPostCode : Return Client.PostCode.Value
            Case EInfoClient.EICTown : Return Client.Town.Value
            Case EInfoClient.EICBirthDate : Return Client.BirthDate.DateFormatString
            Case EInfoClient.EICComment : Return Client.Comment.Value
            Case EInfoClient.EICExternalRef : Return Client.CExternalRef.Value
            Case EInfoClient.EICPhoto : Return If(File.Exists(PhotoFileName(Client.Code.Value)), "PhotoClient", "")
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>The photo file of a client: ClientPhotoPath\&lt;code&gt;.jpg.</summary>
    Friend Function PhotoFileName(ByVal ClientCode As String) As String
        Return GB.ConcatDirectoryFile(GClientPhotoPath, ClientCode & ".jpg")
    End Function

    ''' <summary>
    ''' Copies into the client database the info lists (GData table InfoListItem) of the extra
    ''' information of a company that are filled from the client, each under the client field it
    ''' fills: the client forms offer their items for that field.
    ''' </summary>
    Public Function CopyInfolist(ByVal CompanyCode As GBString) As Boolean
        Dim items As New DataTable()
        Using data As New GMDB()
            If Not data.Init(GD.DSN) OrElse Not data.ExecuteQueryWithResultNoNbr("SELECT MoreInfo.Code AS MoreInfo_Code, InfoListItem.Code, InfoListItem.Label FROM MoreInfo INNER JOIN InfoListItem ON InfoListItem.CompanyCode = MoreInfo.InfoList_CompanyCode AND InfoListItem.InfoList_Code = MoreInfo.InfoList_Code WHERE MoreInfo.CompanyCode = @p0 AND MoreInfo.InfoList_Code <> '' ORDER BY InfoListItem.Label", items, Text(CompanyCode)) Then
                Return Fail("GGGCLient", "CopyInfolist", "Cannot read the info lists of the data database", GD.DSN)
            End If
        End Using
        Dim fields As DataTable = Query("GGGCLient", "CopyInfolist", "SELECT MoreInfo_Code, InfoClient FROM MoreInfoAutorised WHERE CompanyCode = @p0", Text(CompanyCode))
        If fields Is Nothing Then Return False
        Return Write(True, Function()
                               If Not Execute("GGGCLient", "CopyInfolist", "DELETE FROM InfoListItem WHERE CompanyCode = @p0", Text(CompanyCode)) Then Return False
                               For Each field As DataRow In fields.Rows
                                   Dim moreInfoCode As String = GBString.ConvertFromSQL(field("MoreInfo_Code"))
                                   For Each item As DataRow In items.Rows.Cast(Of DataRow)().Where(Function(row) GBString.ConvertFromSQL(row("MoreInfo_Code")) = moreInfoCode)
                                       If Not Execute("GGGCLient", "CopyInfolist", "INSERT INTO InfoListItem (CompanyCode, InfoClient, Code, Label) VALUES (@p0, @p1, @p2, @p3)",
                                           Text(CompanyCode), CInt(GBConvert.FieldNumber(field("InfoClient"))), GBString.ConvertFromSQL(item("Code")), GBString.ConvertFromSQL(item("Label"))) Then Return False
                                   Next
                               Next
                               Return True
                           End Function)
    End Function

    ''' <summary>The items (labels) that the client forms offer for a field of a client, as CopyInfolist copied them.</summary>
    Public Function InfoListItems(ByVal CompanyCode As GBString, ByVal InfoClient As EInfoClient) As List(Of String)
        Dim result As New List(Of String)
        Dim rows As DataTable = Query("GGGCLient", "InfoListItems", "SELECT DISTINCT Label FROM InfoListItem WHERE CompanyCode = @p0 AND InfoClient = @p1 ORDER BY Label", Text(CompanyCode), CInt(InfoClient))
        If rows IsNot Nothing Then
            For Each row As DataRow In rows.Rows
                result.Add(GBString.ConvertFromSQL(row("Label")))
            Next
        End If
        Return result
    End Function

    ''' <summary>Deletes the families of a company that no client belongs to any more.</summary>
    Public Function ClearEmptyFamilies(ByVal CompanyCode As GBString) As Boolean
        Return Write(True, Function() Execute("GGGCLient", "ClearEmptyFamilies", "DELETE FROM Family WHERE CompanyCode = @p0 AND Code NOT IN (SELECT Family_Code FROM Client WHERE CompanyCode = @p0 AND Family_Code IS NOT NULL)", Text(CompanyCode)))
    End Function

    ' ---- The values that the printing formats print ----

    ''' <summary>Sets the card values that the printing formats print (GD.*ToEdit) to those of a card.</summary>
    Public Sub UpdateBadgeHistoInfoToEdit(ByVal BadgeHisto As GBadgeHisto)
        Dim gd As GData.GGData = GGGCLient.GD
        gd.CardNumberToEdit.Value = BadgeHisto.NumBadge.Value
        gd.LoyaltyCardCreationToEdit.Value = BadgeHisto.CreationDate.Value
        gd.LoyaltyCardDeliveryToEdit.Value = BadgeHisto.DeliveryDate.Value
        gd.LoyaltyCardExpirationToEdit.Value = BadgeHisto.EndValidityDate.Value
        gd.LoyaltyContractCodeToEdit.Value = BadgeHisto.ContractCode.Value
    End Sub

    ''' <summary>
    ''' Sets the client values that the printing formats print to those of a client: his newest
    ''' valid card, or none. False when the client has no valid card.
    ''' </summary>
    Public Function UpdateClientInfoToEdit(ByVal CompanyCode As GBString, ByVal ClientCode As GBString) As Boolean
        Dim serialNumber As New GBString()
        Dim badge As GBadgeHisto = Nothing
        GD.ResetAllClientValues()
        If Not FindSerialNumberFromClient(CompanyCode, ClientCode, True, serialNumber) Then Return False
        If Not FindBadgeHistoFromClientAndSerialNumber(CompanyCode, serialNumber, ClientCode, True, badge) Then Return False
        UpdateBadgeHistoInfoToEdit(badge)
        Return True
    End Function

    ' ---- Orders and payment orders ----

    ''' <summary>The orders of a company in a work table, the newest first; Nothing, with Error set, when they can't be read.</summary>
    Public Function FindOrders(ByVal CompanyCode As GBString, ByVal WorkTable As EOrderWorkTable) As GCollectionGOrder
        Dim rows As DataTable = Query("GGGCLient", "FindOrders", "SELECT * FROM ClientOrder WHERE CompanyCode = @p0 AND WorkTable = @p1 ORDER BY OrderDate DESC, Code", Text(CompanyCode), CInt(WorkTable))
        If rows Is Nothing Then Return Nothing
        Dim result As New GCollectionGOrder()
        For Each row As DataRow In rows.Rows
            Dim order As New GOrder()
            order.Load(row)
            result.Add(order, order.Code.Value)
        Next
        Return result
    End Function

    ''' <summary>The payment orders of a company in a work table, the newest first; Nothing, with Error set, when they can't be read.</summary>
    Public Function FindPaymentOrders(ByVal CompanyCode As GBString, ByVal WorkTable As EPaymentOrderWorkTable) As GCollectionGPaymentOrder
        Dim rows As DataTable = Query("GGGCLient", "FindPaymentOrders", "SELECT * FROM PaymentOrder WHERE CompanyCode = @p0 AND WorkTable = @p1 ORDER BY PaymentDate DESC, Code", Text(CompanyCode), CInt(WorkTable))
        If rows Is Nothing Then Return Nothing
        Dim result As New GCollectionGPaymentOrder()
        For Each row As DataRow In rows.Rows
            Dim paymentOrder As New GPaymentOrder()
            paymentOrder.Load(row)
            result.Add(paymentOrder, paymentOrder.Code.Value)
        Next
        Return result
    End Function

    ' ---- Clients' codes ----

    ''' <summary>
    ''' The number of the last client made at this cash desk, kept by the server (table
    ''' ClientCounter); a new client's code is the desk's code and the next number.
    ''' </summary>
    Public Property LastClientCode As Integer
        Get
            Dim rows As DataTable = Query("GGGCLient", "LastClientCode", "SELECT LastClientCode FROM ClientCounter WHERE CompanyCode = @p0 AND CashDeskCode = @p1", CompanyCode.Value, CashDeskCode.Value)
            If rows Is Nothing OrElse rows.Rows.Count = 0 Then Return 0
            Return CInt(GBConvert.FieldNumber(rows.Rows(0)("LastClientCode")))
        End Get
        Set(ByVal Value As Integer)
            Write(True, Function() Execute("GGGCLient", "LastClientCode", "DELETE FROM ClientCounter WHERE CompanyCode = @p0 AND CashDeskCode = @p1", CompanyCode.Value, CashDeskCode.Value) AndAlso
                            Execute("GGGCLient", "LastClientCode", "INSERT INTO ClientCounter (CompanyCode, CashDeskCode, LastClientCode) VALUES (@p0, @p1, @p2)", CompanyCode.Value, CashDeskCode.Value, Value))
        End Set
    End Property

    ''' <summary>The code of the next client made at this cash desk: its code on two digits at least, then LastClientCode + 1 on seven.</summary>
    Public Function NextClientCode() As String
        Dim desk As String = CashDeskCode.Value
        If IsNumeric(desk) Then desk = CInt(desk).ToString("00")
        Return desk & (LastClientCode + 1).ToString("0000000")
    End Function

    ' ---- Upkeep ----

    ''' <summary>
    ''' Empties the server's data of the season: with AllClients, every client with his family,
    ''' cards and counters; otherwise only what the clients bought, their orders and payment
    ''' orders. The client, family and order of the sale are dropped.
    ''' </summary>
    Public Function ResetClients(ByVal AllClients As Boolean) As Boolean
        Dim result As Boolean = Write(True, Function()
                                                Dim ok As Boolean = Execute("GGGCLient", "ResetClients", "DELETE FROM SMIOrder") AndAlso
                                                    Execute("GGGCLient", "ResetClients", "DELETE FROM SOOrder") AndAlso
                                                    Execute("GGGCLient", "ResetClients", "DELETE FROM ClientOrder") AndAlso
                                                    Execute("GGGCLient", "ResetClients", "DELETE FROM PaymentOrder")
                                                If ok AndAlso AllClients Then
                                                    ok = Execute("GGGCLient", "ResetClients", "DELETE FROM BadgeHisto") AndAlso
                                                        Execute("GGGCLient", "ResetClients", "DELETE FROM Client") AndAlso
                                                        Execute("GGGCLient", "ResetClients", "DELETE FROM Family") AndAlso
                                                        Execute("GGGCLient", "ResetClients", "DELETE FROM ClientCounter")
                                                End If
                                                Return ok
                                            End Function)
        If result Then
            Order = Nothing
            If AllClients Then
                Client = Nothing
                Family = Nothing
            End If
        End If
        Return result
    End Function
End Class
