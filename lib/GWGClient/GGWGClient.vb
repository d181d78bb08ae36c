Imports GBasic
Imports GGCLient

''' <summary>Hands out the one GGWGClient engine of the process.</summary>
Public Class GWGCGlobal
    Private Shared ReadOnly m_GWGC As New GGWGClient()

    Public ReadOnly Property GWGC() As GGWGClient
        Get
            Return m_GWGC
        End Get
    End Property
End Class

''' <summary>
''' The client windows: the clients and their cards, the batch of client cards, the order list and
''' the payment order list. They work on the client engine (GGC): what the user chooses in them is
''' handed back there (the client of the sale, the order taken into it, the lists of orders and
''' payment orders to print, cancel or encash).
''' </summary>
Public Class GGWGClient
    Friend Shared ReadOnly Property GGC() As GGGCLient
        Get
            Return New GGCGlobal().GGC
        End Get
    End Property

    ''' <summary>True when the windows can be shown: the client engine is connected to its server.</summary>
    Public Function Init() As Boolean
        Return GGC.IsConnected()
    End Function

    ''' <summary>Closes the connections of the windows' engine (before the admin tool moves the database files).</summary>
    Public Sub DisconnectAll()
        GGC.DisconnectDB()
    End Sub

    ''' <summary>
    ''' Opens the client window on the clients of a company. The user searches a client (by code,
    ''' name, town or card number; with UseOfFamily 1, among the clients of a family), creates one
    ''' (AllowCreate), changes him (AllowUpdate) and his cards (AllowUpdateLoyalty: new card;
    ''' AllowBlockCard, AllowDeleteCard, AllowCloneCard), and chooses him with OK: he becomes
    ''' GGC.Client (and his family GGC.Family with UseOfFamily 1). For the sale (ECMSale) the card he
    ''' is chosen through, when valid, becomes his CurrentBadgeHisto, and the deposits of the cards
    ''' handed out go to GGC.collCautions. NumBadge (or InitialClient) opens the window on a client;
    ''' with Display False it opens on a new client. A new client takes the contract customer of
    ''' LastSOperation. True when a client was chosen; False at once when the server is not connected.
    ''' </summary>
    Public Function ShowClient(ByVal frm As Object, ByVal CompanyCode As GBString, ByVal AllowUpdate As Boolean, ByVal AllowUpdateLoyalty As Boolean, ByVal AllowBlockCard As Boolean, ByVal AllowDeleteCard As Boolean, ByVal AllowCloneCard As Boolean, ByVal AllowCreate As Boolean,
                               ByVal CashDeskModelCode As GBString, ByVal Mode As ECallMode, ByVal LastSOperation As GSale.GSOperation, ByVal NumBadge As String,
                               Optional ByVal Display As Boolean = True, Optional ByVal UseOfFamily As Short = 0, Optional ByVal InitialClient As GClient = Nothing) As Boolean
        If Not GGC.IsConnected() Then Return False
        Using window As New frmClient(CompanyCode, Mode, New frmClient.Rights(AllowUpdate, AllowUpdateLoyalty, AllowBlockCard, AllowDeleteCard, AllowCloneCard, AllowCreate), True, UseOfFamily = 1)
            window.Text = "Clients - " & TextOf(CompanyCode) & If(CashDeskModelCode Is Nothing OrElse CashDeskModelCode.Value = "", "", " - " & CashDeskModelCode.Value)
            If LastSOperation IsNot Nothing Then window.DefaultContractCustomer = LastSOperation.ContractCustomerCode.Value
            Dim clientCode As New GBString()
            If InitialClient IsNot Nothing Then
                window.OpenClient(InitialClient.Code.Value, "")
            ElseIf NumBadge <> "" AndAlso GGC.FindClientFromSerialNumber(CompanyCode, New GBString(NumBadge), clientCode, False) Then
                window.OpenClient(clientCode.Value, NumBadge)
            ElseIf Not Display Then
                window.NewClient()
            End If
            Return ChooseClient(window, frm, Mode, UseOfFamily = 1)
        End Using
    End Function

    ''' <summary>
    ''' Opens the client window on one client, on his card NumBadge when he holds it, without the
    ''' search. OK makes him GGC.Client, with that card as his CurrentBadgeHisto when it is valid.
    ''' True when he was chosen.
    ''' </summary>
    Public Function ShowFormClient(ByVal CompanyCode As GBString, ByVal AllowUpdate As Boolean, ByVal AllowUpdateLoyalty As Boolean, ByVal AllowBlockCard As Boolean, ByVal AllowDeleteCard As Boolean, ByVal AllowCloneCard As Boolean, ByVal ClientCode As GBString, ByVal NumBadge As String) As Boolean
        If Not GGC.IsConnected() Then Return False
        Using window As New frmClient(CompanyCode, ECallMode.ECMSale, New frmClient.Rights(AllowUpdate, AllowUpdateLoyalty, AllowBlockCard, AllowDeleteCard, AllowCloneCard, False), False, False)
            window.Text = "Client - " & TextOf(CompanyCode)
            If Not window.OpenClient(TextOf(ClientCode), NumBadge) Then
                GUI.GErrorMessage.Display(GGC.Error, False)
                Return False
            End If
            Return ChooseClient(window, Nothing, ECallMode.ECMSale, False)
        End Using
    End Function

    ''' <summary>Shows the client window and hands the client chosen to the engine.</summary>
    Private Function ChooseClient(ByVal Window As frmClient, ByVal Owner As Object, ByVal Mode As ECallMode, ByVal UseOfFamily As Boolean) As Boolean
        If Window.ShowDialog(TryCast(Owner, IWin32Window)) <> DialogResult.OK OrElse Window.ChosenClient Is Nothing Then Return False
        Dim client As GClient = Window.ChosenClient
        client.CurrentBadgeHisto = Nothing
        If Mode = ECallMode.ECMSale AndAlso Window.ChosenBadge IsNot Nothing AndAlso Window.ChosenBadge.IsValid() Then client.CurrentBadgeHisto = Window.ChosenBadge
        GGC.Client = client
        If UseOfFamily Then
            Dim family As GFamily = Nothing
            GGC.Family = If(client.Family_Code.Value <> "" AndAlso GGC.FindFamily(client.CompanyCode, client.Family_Code, family), family, Nothing)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Opens the window of a batch of client cards. InList gives CompanyCode, WarningQuantity (a
    ''' quantity above it is confirmed first; 0 for none) and CashDeskModel. OutList gets Action
    ''' ("cmdOK_Click" or "cmdCancel_Click"), and on OK TicketQuantity, ClientName, TicketCode (the
    ''' ticket sold with each card, code and usage; "" for none) and BadgeHisto, the model of the
    ''' cards (company, card system, card type, contract, end of validity).
    ''' </summary>
    Public Sub ShowCreateMultiCards(ByVal InList As Collection, ByRef OutList As Collection)
        Dim companyCode As GBString = TryCast(InList("CompanyCode"), GBString)
        Dim warningQuantity As Integer = CInt(Val(CStr(InList("WarningQuantity"))))
        OutList = New Collection()
        If Not GGC.IsConnected() Then
            GUI.GErrorMessage.Display(GGC.Error, False)
            OutList.Add(New GBString("cmdCancel_Click"), "Action")
            Return
        End If
        Using window As New frmCreateMultiCards(If(companyCode, New GBString(GGC.CompanyCode.Value)), warningQuantity)
            Dim model As GData.GCashDeskModel = TryCast(InList("CashDeskModel"), GData.GCashDeskModel)
            If model IsNot Nothing Then window.Text &= " - " & model.Code.Value
            If window.ShowDialog() = DialogResult.OK Then
                OutList.Add(New GBString("cmdOK_Click"), "Action")
                OutList.Add(New GBInteger With {.Value = window.Quantity}, "TicketQuantity")
                OutList.Add(window.BadgeModel, "BadgeHisto")
                OutList.Add(New GBString(window.ClientName), "ClientName")
                OutList.Add(New GBString(window.TicketCode), "TicketCode")
            Else
                OutList.Add(New GBString("cmdCancel_Click"), "Action")
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Opens the order list of a company: the orders waiting to be printed and the printed ones. The
    ''' user takes a waiting order into the sale (GGC.Order, its client GGC.Client), or chooses
    ''' waiting orders to print (their lines in GGC.EditSOOrderList), printed orders to print again
    ''' (GGC.ReEditSOOrderList) or to cancel (GGC.CancelOrderList). AllowOrder allows these actions;
    ''' printing also needs PrintEnabled. WOrderCode, when not empty, is the order shown first. The
    ''' client form of an order opens with the rights GGC.AllowUpd ... GGC.AllowClone. True when an
    ''' action was chosen; False at once when the server is not connected.
    ''' </summary>
    Public Function ShowOrderList(ByVal frm As Object, ByVal Mode As ECallMode, ByVal CompanyCode As GBString, ByVal CashDeskModelCode As GBString, ByVal Cashier As GData.GCashier, ByVal AllowOrder As Boolean, ByVal WOrderCode As String, ByVal PrintEnabled As Boolean) As Boolean
        GGC.Order = Nothing
        GGC.CancelOrderList = New GCollectionGOrder()
        If GGC.EditSOOrderList Is Nothing Then GGC.EditSOOrderList = New GCollectionGSOOrder()
        If GGC.ReEditSOOrderList Is Nothing Then GGC.ReEditSOOrderList = New GCollectionGSOOrder()
        If Not GGC.IsConnected() Then Return False
        Using window As New frmOrderList(CompanyCode, AllowOrder, PrintEnabled, WOrderCode)
            window.Text = "Orders - " & TextOf(CompanyCode) & If(Cashier Is Nothing, "", " - " & Cashier.Code.Value)
            Return window.ShowDialog(TryCast(frm, IWin32Window)) = DialogResult.OK
        End Using
    End Function

    ''' <summary>
    ''' Opens the payment order list of a company: the payment orders waiting to be encashed and the
    ''' encashed ones. The user chooses waiting ones to encash (GGC.EncashPaymentOrderList) or
    ''' encashed ones whose encashment is cancelled (GGC.CancelPaymentOrderList); AllowOrder allows
    ''' these actions. True when an action was chosen; False at once when the server is not connected.
    ''' </summary>
    Public Function ShowPayOrderList(ByVal frm As Object, ByVal Mode As ECallMode, ByVal CompanyCode As GBString, ByVal CashDeskModelCode As GBString, ByVal Cashier As GData.GCashier, ByVal AllowOrder As Boolean) As Boolean
        GGC.EncashPaymentOrderList = New GCollectionGPaymentOrder()
        GGC.CancelPaymentOrderList = New GCollectionGPaymentOrder()
        If Not GGC.IsConnected() Then Return False
        Using window As New frmPaymentOrderList(CompanyCode, AllowOrder)
            window.Text = "Payment orders - " & TextOf(CompanyCode) & If(Cashier Is Nothing, "", " - " & Cashier.Code.Value)
            Return window.ShowDialog(TryCast(frm, IWin32Window)) = DialogResult.OK
        End Using
    End Function

    ''' <summary>The text of a GBString that may be Nothing.</summary>
    Friend Shared Function TextOf(ByVal Value As GBString) As String
        Return If(Value Is Nothing, "", If(Value.Value, ""))
    End Function
End Class
