' Records stock outflows for articles sold at the cash desk. AllowStock must run first: it checks
' the cashier's right, initialises the stock module, loads the preferred stocks and article
' tickets for the current company, cash desk model, cash desk and cashier, and caches the outcome
' in isStockAllowed. UpdateTransactionStock then walks one transaction's operations and finds each
' article's stock by ticket code plus minimal unit. It converts the sold quantity through the
' article ticket and posts it with UpdateStock, each inside its own stock transaction. Operations
' whose stored flag was set by an earlier successful post are skipped.
Option Strict Off
Option Explicit On
Imports GBasic

Friend Class GSMStock
    ''' <summary>
    ''' Article tickets found under the same key as stockList (ticket code followed by minimal
    ''' unit); filled by GetPreferedStockList and used to turn sale quantities into flow quantities.
    ''' </summary>
    Private articleTicketList As GBasic.GGenericCollection(Of GStock.GArticleTicket)
    ''' <summary>
    ''' Preferred stocks for the current owner; AllowStock fails when this list comes back empty.
    ''' </summary>
    Private stockList As GStock.GCollectionGStock
    ''' <summary>
    ''' Result of the last AllowStock call; False until AllowStock succeeds, and every other member
    ''' checks it.
    ''' </summary>
    Private isStockAllowed As Boolean = False
    Public Function AllowStock() As Boolean
        Dim bResult As Boolean = False
        ' Without the "SSTK" right the flag is set False and the function returns False.
        If GGlobal.UI.Cashier.Allow("SSTK") Then
            ' Each step runs only if the previous one succeeded: module init, then list load, then
            ' a non-empty stock list.
            bResult = GStock.GGStock.Init
            If bResult Then
                bResult = GStock.GGStock.GetPreferedStockList(
                    New GStock.GOwner(GGlobal.UI.CompanyCode, GGlobal.UI.CashDeskModel.CompanyCode,
                                      GGlobal.UI.CashDeskModel.Code, GGlobal.UI.CashDesk.CompanyCode,
                                      GGlobal.UI.CashDesk.Code, GGlobal.UI.Cashier.Code),
                        articleTicketList, stockList)
                ' A successful load that yields no stock still counts as not allowed.
                bResult = bResult AndAlso (stockList.Count > 0)
            End If
        End If
        isStockAllowed = bResult
        Return bResult
    End Function

    ''' <summary>
    ''' Returns Nothing until AllowStock has succeeded, so callers must check for Nothing.
    ''' </summary>
    Public Function GetServerManager() As GBasic.IServerManager
        If isStockAllowed Then
            Return GStock.GGStock.GetServerManager()
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Also called inside the loop below, so a connection lost partway through stops posting the
    ''' remaining operations.
    ''' </summary>
    Private Function IsStockEnabled() As Boolean
        Return isStockAllowed AndAlso GStock.GGStock.GetServerManager.IsConnected
    End Function

    Private Enum EGSMStock As Integer
        EDBLinkLostTitle = 0
        EDBLinkLost = 1
    End Enum

    Public Sub UpdateTransactionStock(ByVal TransactionCode As Integer)
        Dim GControlSaleStock As GSale.GGSale
        Dim SOperation As GSale.GSOperation
        Dim Stock As GStock.GStock
        Dim bResult As Boolean
        Dim bMoreSOperation As Boolean
        Dim iQuantity As Short
        If IsStockEnabled() Then
            GControlSaleStock = GSaleGSLGlobal_definst.GSL
            SOperation = New GSale.GSOperation
            bMoreSOperation = GControlSaleStock.SCashState.FindFirstSOperationFromTransaction(TransactionCode, False, SOperation)
            ' SOperation is refilled in place by FindNextSOperationFromTransaction until it
            ' returns False.
            Do While bMoreSOperation
                If Not CBool(SOperation.IsAlreadyStored.Value) Then
                    If IsStockEnabled() AndAlso GControlSaleStock.IsSaleOperation(SOperation.OperationType) Then
                        If SOperation.Quantity <> 0 Then
                            ' Key is the ticket code followed by the minimal unit, e.g. ticket
                            ' "A12" with minimal unit 1 gives "A121"; tickets with no stock entry
                            ' are passed over.
                            Stock =
                                stockList.FindItem(SOperation.TicketCode.Value &
                                                   SOperation.TicketMinUnit)
                            If Stock IsNot Nothing Then
                                GStock.GGStock.BeginTransaction()
                                ' Uses the same key as the stock lookup; GetSaleFlowQuantity
                                ' converts the sold quantity into the quantity posted to stock.
                                iQuantity =
                                    articleTicketList.FindItem(SOperation.TicketCode.Value &
                                                               SOperation.TicketMinUnit).GetSaleFlowQuantity(
                                        SOperation.Quantity)
                                ' Sales leave stock, so their quantity is negated; a cancel
                                ' operation keeps the positive value. E.g. a converted quantity of
                                ' 3 posts -3 for a sale and +3 for a cancel.
                                If Not GControlSaleStock.IsCancelOperation(SOperation.OperationType) Then
                                    iQuantity = -iQuantity
                                End If
                                bResult = UpdateStock(Stock, iQuantity)
                                ' The warning is shown after the attempt whatever its result; the
                                ' stock transaction is still closed below.
                                If Not GStock.GGStock.GetServerManager.IsConnected Then
                                    MsgBox(GGlobal.MMessage.FindMessage(80, 1), MsgBoxStyle.Exclamation,
                                           GGlobal.MMessage.FindMessage(80, 0))
                                End If
                                ' EndTransaction receives False if either the flow or the save of
                                ' the stored flag failed.
                                If bResult Then
                                    SOperation.IsAlreadyStored.Value = True
                                    bResult = GGlobal.MGUISale.AddNewUpdateSOperation(SOperation,
                                                                                      GDeclaration.EAddNewUpdateSOperation.EUpdateMode,
                                                                                      True)
                                End If
                                GStock.GGStock.EndTransaction(bResult)
                            End If
                        End If
                    End If
                End If
                bMoreSOperation = GControlSaleStock.SCashState.FindNextSOperationFromTransaction(SOperation)
            Loop
            GControlSaleStock = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds an outgoing flow of the Sortie type for the given stock and stamps it with the
    ''' current cashier, cash desk, cash desk model and company; the sign of Quantity carries the
    ''' direction.
    ''' </summary>
    Private Function UpdateStock(ByVal stock As GStock.GStock, ByVal Quantity As Integer) As Boolean
        Dim flow As New GStock.GFlow
        With flow
            .CompanyCode.Value = stock.CompanyCode.Value
            .Stock_CompanyCode.Value = stock.CompanyCode.Value
            .Stock_Code.Value = stock.Code.Value
            .Type = GStock.GDeclaration.EFlowType.EFlowTypeSortie
            .Quantity = Quantity
            .InternalRef = GBasicGBGlobal_definst.GB.InternalRef()
            .InsertUserCode.Value = GGlobal.UI.Cashier.Code.Value
            .InsertCashDeskCode.Value = GGlobal.UI.CashDesk.Code.Value
            .InsertCashDeskCompanyCode.Value = GGlobal.UI.CashDesk.CompanyCode.Value
            .InsertCashDeskModelCode.Value = GGlobal.UI.CashDeskModel.Code.Value
            .InsertCashDeskModelCompanyCode.Value = GGlobal.UI.CashDeskModel.CompanyCode.Value
            .InsertCompanyCode.Value = GGlobal.UI.CompanyCode.Value
        End With
        ' Its result decides in the caller whether the operation gets marked as stored.
        Return stock.AddNewFlow(flow, False)
    End Function
End Class
