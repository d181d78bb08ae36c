' Handles customer orders and payment orders at the sale counter. AllowOrder sets IsOrderAllowed,
' and nearly every public entry point checks it first. ShowOrderList and ShowPaymentList open GWGC
' dialogs and then act on whatever GGC holds afterwards: a selected order is loaded into the
' current sale through SetContextOrder and OrderToSale, while edit, cancel, re-edit, encash and
' cancel-payment lists are written as auto-print files, printed by SMAutoPrint and then
' transferred to other work tables by the End* routines. The private mvar flags record which list
' is in progress and are read through accessor functions. SetContextOrder saves the invoicing
' setting and UI mode, which SetContextSale and NewTransaction later restore, and SaleToOrder
' writes the edited sale lines back into the order.
Imports System.Configuration.Assemblies
Imports GData.GDeclaration
Imports GCard.GDeclaration
Imports GReport.GDeclaration
Imports GSale.GDeclaration
Imports VB = Microsoft.VisualBasic
Imports GUI.GErrorMessage
Imports GUI.GMessageBox
Imports GUI.GGUILib
Imports System.Drawing.Printing

''' <summary>
''' Acts on the shared objects GGC, GSL, GD, UI, SConfig, SOperation and frmSale.DefInstance rather
''' than on its own data, so the order of calls between its methods matters.
''' </summary>
Friend Class GSMOrder

    ''' <summary>
    ''' Written only by AllowOrder. Every flag accessor below ANDs with it, so if a later AllowOrder
    ''' call returns False, every order mode reads as off even while its mvar flag is still True.
    ''' </summary>
    Public IsOrderAllowed As Boolean
    ''' <summary>
    ''' Handed to GWGC.ShowOrderList. ShowMainOrder clears it before the Order action so the list
    ''' opens without a preset code.
    ''' </summary>
    Public WOrderCode As String
    ''' <summary>
    ''' Set True by SetContextOrder once an order is loaded into the sale, and cleared when
    ''' ShowOrderList runs from the main menu. SaleToOrder, ReShowOrderList and NewTransaction only
    ''' act while it is set.
    ''' </summary>
    Private mvarModifyingOrder As Boolean
    ''' <summary>
    ''' Set by the re-edit branch of ShowOrderList. ShowOrderList's own reset at its top leaves it
    ''' alone, and only ReShowOrderList clears it.
    ''' </summary>
    Private mvarReeditingOrder As Boolean
    ''' <summary>
    ''' Set when the edit list was printed. GetEditList, EndEdition and SetGGCOrder read it through
    ''' EditingOrder.
    ''' </summary>
    Private mvarEditingOrder As Boolean
    ''' <summary>
    ''' Set by ShowPaymentList just before the encash files are written, and cleared by EndEncash.
    ''' </summary>
    Private mvarEncashingPaymentOrder As Boolean
    ''' <summary>
    ''' Set by ShowOrderList before the cancel files are written, and cleared by EndCancelOrder.
    ''' </summary>
    Private mvarCancelingOrder As Boolean
    ''' <summary>
    ''' Set by ShowPaymentList before the cancel-payment files are written, and cleared by
    ''' EndCancelPayment.
    ''' </summary>
    Private mvarCancelingPaymentOrder As Boolean
    ''' <summary>
    ''' Holds SConfig.AutomaticInvoicing as it was when SetContextOrder switched it off.
    ''' NewTransaction writes it back.
    ''' </summary>
    Dim SConfigAutomaticInvoicingSaved As Boolean
    ''' <summary>
    ''' Holds UI.CurrentMode from before SetContextOrder forced the adjustment mode. SetContextSale
    ''' restores it.
    ''' </summary>
    Dim UICurrentModeSaved As EUISaleMode

    ''' <summary>
    ''' Members serve as message indexes passed with 71 to MMessage.FindMessage. They take the
    ''' implicit values 0 to 6 in declaration order, so inserting a member shifts every message
    ''' after it.
    ''' </summary>
    Private Enum EGSMOrder
        EEncashing
        ECanceling
        EEditing
        EEditInvoicingTitle
        EEditInvoivingQuestion
        EMBExclam
        EMBExclam1
    End Enum

    ''' <summary>
    ''' This and the five accessors below return their flag only while IsOrderAllowed is True.
    ''' Callers outside the class see a mode as active only if order handling is still allowed.
    ''' </summary>
    Public Function ReeditingOrder() As Boolean
        ReeditingOrder = IsOrderAllowed And mvarReeditingOrder
    End Function

    Public Function CancelingPaymentOrder() As Boolean
        CancelingPaymentOrder = IsOrderAllowed And mvarCancelingPaymentOrder
    End Function

    Public Function CancelingOrder() As Boolean
        CancelingOrder = IsOrderAllowed And mvarCancelingOrder
    End Function

    Public Function EncashingPaymentOrder() As Boolean
        EncashingPaymentOrder = IsOrderAllowed And mvarEncashingPaymentOrder
    End Function

    Public Function EditingOrder() As Boolean
        EditingOrder = IsOrderAllowed And mvarEditingOrder
    End Function

    Public Function ModifyingOrder() As Boolean
        ModifyingOrder = IsOrderAllowed And mvarModifyingOrder
    End Function

    ''' <summary>
    ''' Shows the main order menu modally, then sends the chosen action to the matching list. Cancel
    ''' does nothing, and every other action runs under a wait cursor on frm.
    ''' </summary>
    Public Sub ShowMainOrder(ByVal frm As System.Windows.Forms.Form)
        Dim LocalfrmMainOrder As frmMainOrder
        Dim LocalActionOrder As frmMainOrder.MainOrderAction
        LocalfrmMainOrder = New frmMainOrder
        LocalfrmMainOrder.ShowDialog()
        LocalActionOrder = LocalfrmMainOrder.Action
        ' Only this test is made against Cancel. An action value not covered by the Select Case
        ' still switches the cursor to wait and back.
        If LocalfrmMainOrder.Action<>frmMainOrder.MainOrderAction.Cancel Then
            frm.Cursor=System.Windows.Forms.Cursors.WaitCursor
            frm.Refresh
            Select Case LocalActionOrder
                Case frmMainOrder.MainOrderAction.Order
                    SMOrder.WOrderCode=""
                    SMOrder.ShowOrderList(frmSale.DefInstance, UI.CompanyCode, GGCLient.GDeclaration.ECallMode.ECMFromMainMenu)
                    ' Refreshes the sale screen's operation type, because the order list may have
                    ' loaded an order and changed SOperation.OperationType.
                    frmSale.DefInstance.UpdateOperationType(SOperation.OperationType, True)
                Case frmMainOrder.MainOrderAction.Payment
                    SMOrder.ShowPaymentList(frmSale.DefInstance, UI.CompanyCode, GGCLient.GDeclaration.ECallMode.ECMFromMainMenu)
                    frmSale.DefInstance.UpdateOperationType(SOperation.OperationType, True)
                Case frmMainOrder.MainOrderAction.FollowUp
                    ' The follow-up path passes the caller's frm and ECMFromClientFollowUp, unlike
                    ' the two list paths, which use frmSale and the main-menu mode.
                    GRC.Init
                    SMOrder.ShowClientFollowup(frm, UI.CompanyCode, GGCLient.GDeclaration.ECallMode.ECMFromClientFollowUp)
            End Select
            frm.Cursor=System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' The cashier needs the "SCRMOrderManagement" right, and either the client or the rental
    ''' module must be allowed. Only then does GWGC.Init run, and its result becomes IsOrderAllowed.
    ''' ShowOrderList, ShowPaymentList and ShowClientFollowup call this again while building their
    ''' GWGC arguments, so each of those calls re-runs GWGC.Init and rewrites IsOrderAllowed.
    ''' </summary>
    Public Function AllowOrder() As Boolean
        Dim LocalResult As Boolean
        LocalResult=False
        If (UI.Cashier.Allow("SCRMOrderManagement") and (SMClient.IsClientAllowed or SMRental.IsRentalAllowed)) Then LocalResult=GWGC.Init
        IsOrderAllowed=LocalResult
        AllowOrder=LocalResult
    End Function

    ''' <summary>
    ''' True only when orders are allowed, GGC is connected, GSL finds a last operation, and that
    ''' operation's type is EOTOrderBookDeposit.
    ''' </summary>
    Public Function EnabledOrder(ByRef SOperation As GSale.GSOperation) As Boolean
        Dim LocalSOperation As GSale.GSOperation
        LocalSOperation = New GSale.GSOperation
        EnabledOrder=False
        If (IsOrderAllowed) and (GGC.IsConnected) Then
            If GSL.FindLastOperation(LocalSOperation)
                If LocalSOperation.OperationType = EOperation.EOTOrderBookDeposit Then
                    EnabledOrder=True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Opens the payment-order dialog and then processes at most one of the two lists GGC filled,
    ''' checking the encash list before the cancel list. Each processed branch writes one file per
    ''' payment, prints them with a count equal to the list size, transfers the payments and calls
    ''' itself again to reopen the dialog. The chain ends when the dialog comes back with both lists
    ''' empty. A lost connection shows the error and returns False.
    ''' </summary>
    Public Function ShowPaymentList(ByRef frm As Object, ByRef CompanyCode As GBasic.GBString, ByRef Mode As GGCLient.GDeclaration.ECallMode) As Boolean
        Dim LocalResult As Boolean
        LocalResult=True
        ' Both flags are reset first so that EndEncash and EndCancelPayment only act on lists
        ' chosen in this round.
        mvarEncashingPaymentOrder=False
        mvarCancelingPaymentOrder=False
        If IsOrderAllowed Then
            GWGC.ShowPayOrderList(Nothing, GGCLient.GDeclaration.ECallMode.ECMFromMainMenu, CompanyCode, UI.CashdeskModel.Code, UI.Cashier, AllowOrder())
            ' Connectivity is checked after the dialog closes, since the dialog is what can drop
            ' the connection.
            If GGC.IsConnected = False Then
                SMClient.DisplayErrConnectionLost
                LocalResult=False
            Else
                If Mode = GGCLient.GDeclaration.ECallMode.ECMFromMainMenu Then
                    If GGC.EncashPaymentOrderList.Count > 0 Then
                        mvarEncashingPaymentOrder=True
                        Call CreatePaymentFiles(GGC.EncashPaymentOrderList)
                        ' CShort limits the file count passed to SMAutoPrint. A list of more than
                        ' 32767 payments throws an overflow here.
                        SMAutoPrint.Run(False, CShort(GGC.EncashPaymentOrderList.Count), MMessage.FindMessage(71, EGSMOrder.EEncashing), "")
                        ' EndEncash transfers the payments and replaces GGC.EncashPaymentOrderList
                        ' with an empty collection, so the recursive call below does not see the
                        ' same payments again.
                        Call EndEncash
                        Call ShowPaymentList(frm, CompanyCode, Mode)
                        ' A processed branch returns True whatever the recursive call returned.
                        ShowPaymentList=True
                        Exit function
                    End If
                    If GGC.CancelPaymentOrderList.Count > 0 Then
                        mvarCancelingPaymentOrder=True
                        Call CreatePaymentFiles(GGC.CancelPaymentOrderList)
                        SMAutoPrint.Run(False, CShort(GGC.CancelPaymentOrderList.Count), MMessage.FindMessage(71, EGSMOrder.ECanceling), "")
                        Call EndCancelPayment
                        Call ShowPaymentList(frm, CompanyCode, Mode)
                        ShowPaymentList=True
                        Exit function
                    End If
                End If
            End If

        End If
        ShowPaymentList=LocalResult
    End Function

    ''' <summary>
    ''' Opens the order dialog and acts on its outcome in this order of priority. A selected order
    ''' (GGC.Order) is loaded into the sale; otherwise an edit list is printed, then a cancel list,
    ''' then a re-edit list. Each printing branch calls the method again to reopen the dialog. The
    ''' result is True only after a printing branch; the order-load path and a dialog with nothing
    ''' chosen return False.
    ''' </summary>
    Public Function ShowOrderList(frm As System.Windows.Forms.Form, CompanyCode As GBasic.GBString, ByVal Mode As GGCLient.GDeclaration.ECallMode) As Boolean
        Dim LocalResult As Boolean
        Dim NbFiles As Short
        LocalResult=False
        If IsOrderAllowed Then
            ' Fresh collections are created before the dialog so that the Count tests below
            ' reflect only what was chosen in this dialog.
            GGC.EditSOOrderList = New GGCLient.GCollectionGSOOrder
            GGC.ReEditSOOrderList = New GGCLient.GCollectionGSOOrder
            ' The client-management rights passed to the dialog through GGC combine cashier rights
            ' with SConfig switches. Creating or updating a client needs both "SCRMCMUpdate" and
            ' the matching SConfig flag.
            GGC.AllowUpd=UI.Cashier.Allow("SCRMCMUpdate") And SConfig.AllowUpdateClient
            GGC.AllowCreate=UI.Cashier.Allow("SCRMCMUpdate") And SConfig.AllowCreateClient
            GGC.AllowUpdLoyalty=UI.Cashier.Allow("SCRMCMUpdateLoyalty") And SConfig.AllowUpdateClient
            GGC.AllowBlock=UI.Cashier.Allow("SCRMCMBlockCard")
            GGC.AllowDelete=UI.Cashier.Allow("SCRMCMDeleteCard")
            GGC.AllowClone=UI.Cashier.Allow("SCRMCMCloneCard")
            GWGC.ShowOrderList(Nothing, Mode, CompanyCode, UI.CashdeskModel.Code, UI.Cashier, AllowOrder(), WOrderCode, UI.PrintEnabled)
            If GGC.IsConnected = False Then
                SMClient.DisplayErrConnectionLost
                LocalResult=False
            Else
                If Mode = GGCLient.GDeclaration.ECallMode.ECMFromMainMenu Then
                    mvarModifyingOrder=False
                    mvarEditingOrder=False
                    mvarCancelingOrder=False
                    ' When GGC.Order is set, the sale takes a contract customer from the order
                    ' first and from the client second. For example, with the sale on "" and the
                    ' order on "C1", the sale switches to C1. With the sale and the order both on
                    ' C1 and the client on C2, it switches to C2.
                    If GGC.Order Is Nothing = False Then     'Mode recherche commande
                        If SOperation.ContractCustomerCode.Value<>GGC.Order.ContractCustomer_Code.Value Then
                            frmSale.DefInstance.UpdateContractCustomerCode(GGC.Order.ContractCustomer_Code.Value, True)
                        ElseIf SOperation.ContractCustomerCode.Value<>GGC.Client.ContractCustomer_Code.Value Then
                            frmSale.DefInstance.UpdateContractCustomerCode(GGC.Client.ContractCustomer_Code.Value, True)
                        End If
                        If GGC.Client.CurrentBadgeHisto Is Nothing = False Then SMClient.ShowLoyaltyCard(SOperation)
                        ' SetContextOrder must run before OrderToSale because it writes the order
                        ' code into SOperation and saves the invoicing setting and UI mode that
                        ' are restored later.
                        Call SetContextOrder
                        Call OrderToSale
                        frmSale.DefInstance.UpdateSOperationTransaction(True)
                        frmSale.DefInstance.UpdateOperationType(SOperation.OperationType, True)
                    Else
                        If GGC.EditSOOrderList.Count > 0 Then
                            mvarEditingOrder=True
                            ' NbFiles comes back as the number of distinct orders in the edit
                            ' list, which is the number of files SMAutoPrint must expect.
                            Call CreateEditionFiles(NbFiles)
                            SMAutoPrint.Run(False, NbFiles, MMessage.FindMessage(71, EGSMOrder.EEditing), GGC.CConfig.OrderPrintingSupport.Value)
                            frmSale.DefInstance.Cursor = Cursors.Default
                            ' Edited orders are not transferred here. EndEdition does that for
                            ' each printed file while EditingOrder is still set.
                            ShowOrderList(frm, CompanyCode, Mode)
                            ShowOrderList=True
                            Exit function
                        Else
                            If GGC.CancelOrderList.Count > 0
                                mvarCancelingOrder=True
                                Call CreateCancelOrderFiles
                                SMAutoPrint.Run(False, CShort(GGC.CancelOrderList.Count), MMessage.FindMessage(71, EGSMOrder.ECanceling), "")
                                ' EndCancelOrder moves every cancelled order to the cancel work
                                ' table and empties GGC.CancelOrderList before the dialog reopens.
                                Call EndCancelOrder
                                Call ShowOrderList(frm, CompanyCode, Mode)
                                ShowOrderList=True
                                Exit function
                            Else
                                If GGC.ReEditSOOrderList.Count > 0 Then 'Le mode ECMFromMainMenu est utilisé pour la réédition également
                                    ' Only the re-edit flag is raised here. GetEditList and
                                    ' EndEdition give EditingOrder priority, so the re-edit list
                                    ' is used only while EditingOrder is off.
                                    mvarReeditingOrder=True
                                    Call CreateEditionFiles(NbFiles)
                                    SMAutoPrint.Run(False, NbFiles, MMessage.FindMessage(71, EGSMOrder.EEditing), GGC.CConfig.OrderPrintingSupport.Value)
                                    Call ShowOrderList(frm, CompanyCode, Mode)
                                    ShowOrderList=True
                                    Exit function
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ShowOrderList=LocalResult
    End Function

    ''' <summary>
    ''' Reopens the payment dialog only while an encash round is still flagged and the sale form is
    ''' past its first display. Afterwards the sale screen is put back to ticket sale.
    ''' </summary>
    Public Function ReShowPaymentOrderList() As Boolean
        Dim LocalResult As Boolean
        LocalResult=True
        If (EncashingPaymentOrder) and (Not frmSale.DefInstance.FirstTime) Then
            LocalResult=ShowPaymentList(frmSale.DefInstance, UI.CompanyCode, GGCLient.GDeclaration.ECallMode.ECMFromMainMenu)
            frmSale.DefInstance.UpdateOperationType(EOperation.EOTTicketSale, True)
        End If
        ReShowPaymentOrderList=LocalResult
    End Function

    ''' <summary>
    ''' Reopens the order list only after an order was loaded into the sale (mvarModifyingOrder).
    ''' The edit, cancel and re-edit flags are cleared first so that no earlier print round is
    ''' handled again.
    ''' </summary>
    Public Function ReShowOrderList() As Boolean
        Dim LocalResult As Boolean
        LocalResult=True
        If (IsOrderAllowed) and (frmSale.DefInstance.FirstTime=False) and (mvarModifyingOrder) Then
            mvarEditingOrder=False
            mvarCancelingOrder=False
            mvarReeditingOrder=False
            LocalResult=ShowOrderList(frmSale.DefInstance, UI.CompanyCode, GGCLient.GDeclaration.ECallMode.ECMFromMainMenu)
            frmSale.DefInstance.UpdateOperationType(EOperation.EOTTicketSale, True)
        End If
        ReShowOrderList=LocalResult
    End Function

    ''' <summary>
    ''' Writes the current transaction's sale lines back into GGC.Order, replacing all of its lines.
    ''' It also updates the order total, can print the invoice, restores the sale context and
    ''' removes the transaction from the sale. When no order is being modified there is nothing to
    ''' do, and it returns True. On success TransactionCode receives SOperation.TransactionCode.
    ''' </summary>
    Public Function SaleToOrder(ByRef TransactionCode As Short) As Boolean
        Dim LocalSOperation As GSale.GSOperation
        LocalSOperation = New GSale.GSOperation
        Dim LocalSOOrder As GGCLient.GSOOrder
        Dim ContinueSOperation, ContinueOK As Boolean
        Dim InternalRefMain As Double
        Dim NumL As Short
        Dim MsgBoxAnswer As MsgBoxResult
        Dim OrderTotalAmount As Double = 0
        If (IsOrderAllowed = False) or (GGC.Order Is Nothing) or (frmSale.DefInstance.FirstTime) or (ModifyingOrder = False) Then
            SaleToOrder = True
        Else
            ContinueOK = GSL.BeginTransaction
            ContinueOK = GGC.BeginTransaction
            ' Skips non-sale operations at the start of the transaction so that the order-code
            ' test below looks at the first real sale line.
            ContinueSOperation = GSL.SCashState.FindFirstSOperationFromTransaction(SOperation.TransactionCode, False, LocalSOperation)
            Do While (ContinueSOperation = True) and (GSL.IsSaleOperation(LocalSOperation.OperationType) = False)
                ContinueSOperation = GSL.SCashState.FindNextSOperationFromTransaction(LocalSOperation)
            Loop
            ' A first sale line without an order code means the transaction does not belong to an
            ' order. The search and both transactions are closed, and the method returns True
            ' without touching the order.
            If LocalSOperation.OrderCode.Value = "" Then
                Call GSL.EndFindSOperationFromTransaction
                SaleToOrder = True
                Call GSL.EndTransaction(ContinueOK)
                Call GGC.EndTransaction(ContinueOK)
                Exit Function
            End If
            ' The order's existing lines are deleted before the new ones are inserted. If this
            ' fails, ContinueOK stays False and the loop below inserts nothing.
            ContinueOK = GGC.Order.DeleteAllSOOrder(False)
            Do While ContinueSOperation = True
                If (GSL.IsSaleOperation(LocalSOperation.OperationType)) and (ContinueOK = True) Then
                    LocalSOOrder = New GGCLient.GSOOrder
                    Call CopySOperationToSOOrder(LocalSOperation, LocalSOOrder)
                    LocalSOOrder.WorkTable = GGC.Order.WorkTable
                    LocalSOOrder.InternalRef = GB.InternalRef
                    LocalSOOrder.OrderCompanyCode.Value= GGC.Order.CompanyCode.Value
                    LocalSOOrder.Order_Code.Value= GGC.Order.Code.Value
                    ' Main and sub lines are linked with new references. A line whose
                    ' MainInternalRef is 0 becomes a main line, and its new InternalRef is
                    ' remembered; a following line with a nonzero MainInternalRef points to the
                    ' last main line. For example, operations A(0), B(x), C(y) become A with ref
                    ' rA, and B and C with MainInternalRef rA. If the first line is not a main
                    ' line, InternalRefMain is still 0, so that line becomes a main line itself.
                    LocalSOOrder.MainInternalRef = IIf(LocalSOperation.MainInternalRef = 0, 0, InternalRefMain)
                    If LocalSOOrder.MainInternalRef = 0 Then InternalRefMain = LocalSOOrder.InternalRef
                    OrderTotalAmount += LocalSOperation.Amount.Value
                    NumL += 1
                    LocalSOOrder.InsertNum = NumL
                    ContinueOK = LocalSOOrder.AddNew(False)
                    If ContinueOK Then ContinueOK = CopyMoreInfoSaleToOrder(LocalSOperation, LocalSOOrder)
                End If
                ContinueSOperation = GSL.SCashState.FindNextSOperationFromTransaction(LocalSOperation)
            Loop
            If ContinueOK = True Then
                ' The order total is the sum of the sale lines' Amount. It is written only when
                ' every insert and more-info copy succeeded.
                GGC.Order.TotalAmount.Value = OrderTotalAmount
                ContinueOK = GGC.Order.Update(False)
            End If
            ' The invoice is offered only when at least one printer is installed and the
            ' configuration does not say EOIWithout.
            If (ContinueOK = True) and (PrinterSettings.InstalledPrinters.Count > 0) and (GGC.CConfig.OrderInvoice <> GGCLient.GDeclaration.EOrderInvoice.EOIWithout) Then
                If GGC.CConfig.OrderInvoice = GGCLient.GDeclaration.EOrderInvoice.EOIAfterQuestion Then
                    MsgBoxAnswer = VB.MsgBox(MMessage.FindMessage(71, EGSMOrder.EEditInvoivingQuestion), MsgBoxStyle.YesNo + MsgBoxStyle.Question, MMessage.FindMessage(71, EGSMOrder.EEditInvoicingTitle))
                End If
                ' MsgBoxAnswer stays at its default value unless the question was asked, so only
                ' EOIWithoutQuestion or an explicit Yes prints the invoice.
                If (MsgBoxAnswer = MsgBoxResult.Yes) or (GGC.CConfig.OrderInvoice = GGCLient.GDeclaration.EOrderInvoice.EOIWithoutQuestion) Then
                    frmSale.DefInstance.EditTransactionInvoicing(SOperation.TransactionCode, GUI.GReportViewer.DestinationEnum.ePrinter)
                End If
            End If
            ' The sale context is restored whether or not the earlier steps succeeded.
            Call SetContextSale()
            If ContinueOK Then
                ContinueOK = MGUISale.DeleteLastTransaction(False)
                TransactionCode = SOperation.TransactionCode
                frmSale.DefInstance.UpdateGrid(True)
            End If
            ' Both transactions end with the same ContinueOK, so the order side and the sale side
            ' share one outcome. Errors are reported from GSL.Error.
            Call GSL.EndTransaction(ContinueOK)
            Call GGC.EndTransaction(ContinueOK)
            If ContinueOK = False Then GUI.GErrorMessage.Display(GSL.Error, True)
            SaleToOrder = ContinueOK
        End If

    End Function

    ''' <summary>
    ''' Copies every more-info record of an order line onto the sale operation just added. Each copy
    ''' gets a fresh InternalRef from GB, Quantity 1, Store True and the operation's references.
    ''' After a failed add, no more records are added, but the enumeration is still read to its end.
    ''' </summary>
    Private Function CopyMoreInfoOrderToSale(ByRef SOOrder As GGCLient.GSOOrder, ByRef TmpSOperation As GSale.GSOperation) As Boolean
        Dim LocalSMI As GSale.GSSaleMoreInfo
        LocalSMI = New GSale.GSSaleMoreInfo
        Dim LocalSMIOrder As GGCLient.GSMIOrder
        LocalSMIOrder = New GGCLient.GSMIOrder
        Dim ContinueOK, [Continue] As Boolean
        ContinueOK=True
        [Continue] = SOOrder.FindFirstSMIOrder(LocalSMIOrder)
        Do While ([Continue] = True)
            If (ContinueOK = True) Then
                LocalSMI.InternalRef=GB.InternalRef
                LocalSMI.Quantity=1
                ' The record is tied to the sale operation through both the cash-state reference
                ' and the operation's InternalRef. OrderToSale assigns that InternalRef before
                ' calling this.
                LocalSMI.SCashState_InternalRef.Value=TmpSOperation.SCashState_InternalRef.Value
                LocalSMI.SOperation_InternalRef=TmpSOperation.InternalRef
                LocalSMI.Store.Value=True
                LocalSMI.CompanyCode.Value=LocalSMIOrder.MoreInfoCompanyCode.Value
                LocalSMI.Code.Value=LocalSMIOrder.MoreInfoCode.Value
                LocalSMI.Info.Value=LocalSMIOrder.Info.Value
                LocalSMI.NumOrder=LocalSMIOrder.NumOrder
                ContinueOK = TmpSOperation.AddNewSSaleMoreInfo(LocalSMI, False)
            End If
            [Continue] = SOOrder.FindNextSMIOrder(LocalSMIOrder)
        Loop
        CopyMoreInfoOrderToSale = ContinueOK
    End Function

    ''' <summary>
    ''' The reverse of CopyMoreInfoOrderToSale. Every more-info record of a sale operation becomes a
    ''' new order more-info record, linked to SOOrder by work table, order code and InternalRef. It
    ''' stops adding after the first failure, but the enumeration still runs to its end.
    ''' </summary>
    Private Function CopyMoreInfoSaleToOrder(ByRef TmpSOperation As GSale.GSOperation, ByRef SOOrder As GGCLient.GSOOrder) As Boolean
        Dim LocalSMI As GSale.GSSaleMoreInfo
        LocalSMI = New GSale.GSSaleMoreInfo
        Dim LocalSMIOrder As GGCLient.GSMIOrder
        Dim ContinueOK, [Continue] As Boolean
        ContinueOK = True
        [Continue] = TmpSOperation.FindFirstSSaleMoreInfo(LocalSMI, False, Nothing, CType(0, Short))
        Do While ([Continue] = True)
            If (ContinueOK = True) Then
                ' A new object is created for each record so that AddNew always receives a
                ' separate instance.
                LocalSMIOrder = New GGCLient.GSMIOrder
                LocalSMIOrder.WorkTable = SOOrder.WorkTable
                LocalSMIOrder.Companycode.Value=SOOrder.Companycode.Value
                LocalSMIOrder.SOOrder_InternalRef = SOOrder.InternalRef
                LocalSMIOrder.InternalRef=GB.InternalRef
                LocalSMIOrder.Order_Code.Value=SOOrder.Order_Code.Value
                LocalSMIOrder.MoreInfoCompanyCode.Value=LocalSMI.CompanyCode.Value
                LocalSMIOrder.MoreInfoCode.Value=LocalSMI.Code.Value
                LocalSMIOrder.Info.Value=LocalSMI.Info.Value
                LocalSMIOrder.NumOrder=LocalSMI.NumOrder
                ContinueOK = LocalSMIOrder.AddNew(False)
            End If
            [Continue] = TmpSOperation.FindNextSSaleMoreInfo(LocalSMI, False)
        Loop
        CopyMoreInfoSaleToOrder = ContinueOK
    End Function

    ''' <summary>
    ''' Fills the fields that the print-file writers need. The caller sets Quantity, Store and the
    ''' cash-state reference. SOperation_InternalRef takes the order line's InternalRef, and
    ''' CompanyCode comes from the record's own Companycode rather than from MoreInfoCompanyCode.
    ''' </summary>
    Private Sub CopySMIOrderToSSaleMoreInfo(ByRef SMIOrder As GGCLient.GSMIOrder, ByRef SaleMoreInfo As GSale.GSSaleMoreInfo)
        SaleMoreInfo.SOperation_InternalRef = SMIOrder.SOOrder_InternalRef
        SaleMoreInfo.CompanyCode.Value=SMIOrder.Companycode.Value
        SaleMoreInfo.Code.Value=SMIOrder.MoreInfoCode.Value
        SaleMoreInfo.Info.Value=SMIOrder.Info.Value
        SaleMoreInfo.NumOrder=SMIOrder.NumOrder
    End Sub

    ''' <summary>
    ''' Copies a sale operation field by field into an order line. Usage maps to TicketUsage.
    ''' </summary>
    Private Sub CopySOperationToSOOrder(ByRef SOperation As GSale.GSOperation, ByRef SOOrder As GGCLient.GSOOrder)
        SOOrder.CompanyCode.Value=SOperation.CompanyCode.Value
        SOOrder.SCashState_InternalRef.Value=SOperation.SCashState_InternalRef.Value
        SOOrder.TicketCompanyCode.Value=SOperation.TicketCompanyCode.Value
        SOOrder.TicketCode.Value=SOperation.TicketCode.Value
        SOOrder.TicketMinUnit = SOperation.TicketMinUnit
        SOOrder.TicketUsage = SOperation.Usage
        SOOrder.TicketLabel.Value=SOperation.TicketLabel.Value
        SOOrder.Quantity=SOperation.Quantity
        SOOrder.MainCurrencyCode.Value=SOperation.MainCurrencyCode.Value
        SOOrder.TicketPrice.Value=SOperation.TicketPrice.Value
        SOOrder.Amount.Value=SOperation.Amount.Value
        SOOrder.TaxRate.Value=SOperation.TaxRate.Value
        SOOrder.PriceGroupCode.Value=SOperation.PriceGroupCode.Value
        SOOrder.ClientCompanyCode.Value=SOperation.ClientCompanyCode.Value
        SOOrder.Client_Code.Value=SOperation.ClientCode.Value
        SOOrder.OrderCompanyCode.Value=SOperation.OrderCompanyCode.Value
        SOOrder.Order_Code.Value=SOperation.OrderCode.Value
        SOOrder.StartValidityDate.Value=SOperation.StartValidityDate.Value
        SOOrder.EndValidityDate.Value=SOperation.EndValidityDate.Value
        SOOrder.NumFirstTicket=SOperation.NumFirstTicket
        SOOrder.NumControlTicket=SOperation.NumControlTicket
        SOOrder.LinkQuantity=SOperation.LinkQuantity
        SOOrder.NumberOfUnit=SOperation.NumberOfUnit
        SOOrder.Deposit.Value=SOperation.Deposit.Value
        ' This second assignment replaces the value set a few lines above, so the order line keeps
        ' the operation's CurrencyCode in MainCurrencyCode. CopySOOrderToSOperation maps that
        ' field back into CurrencyCode.
        SOOrder.MainCurrencyCode.Value=SOperation.CurrencyCode.Value
    End Sub

    ''' <summary>
    ''' The inverse of CopySOperationToSOperation's counterpart, CopySOperationToSOOrder. It also
    ''' carries both internal references and chooses the contract customer: the order's code when an
    ''' order is given and its code is not empty, otherwise the contract code of the line's client.
    ''' The order's voucher overwrites the operation's voucher only when the voucher is not empty.
    ''' The cancel-file writer passes Nothing, so there the client lookup always decides.
    ''' </summary>
    Private Sub CopySOOrderToSOperation(Order As GGCLient.GOrder, ByRef SOOrder As GGCLient.GSOOrder, ByRef SOperation As GSale.GSOperation)
        Dim TmpClient As GGCLient.GClient
        TmpClient = New GGCLient.GClient
        SOperation.CompanyCode.Value=SOOrder.CompanyCode.Value
        SOperation.SCashState_InternalRef.Value=SOOrder.SCashState_InternalRef.Value
        SOperation.TicketCompanyCode.Value=SOOrder.TicketCompanyCode.Value
        SOperation.TicketCode.Value=SOOrder.TicketCode.Value
        SOperation.TicketMinUnit = SOOrder.TicketMinUnit
        SOperation.Usage = SOOrder.TicketUsage
        SOperation.TicketLabel.Value=SOOrder.TicketLabel.Value
        SOperation.Quantity=SOOrder.Quantity
        SOperation.MainCurrencyCode.Value=SOOrder.MainCurrencyCode.Value
        SOperation.TicketPrice.Value=SOOrder.TicketPrice.Value
        SOperation.Amount.Value=SOOrder.Amount.Value
        SOperation.TaxRate.Value=SOOrder.TaxRate.Value
        SOperation.PriceGroupCode.Value=SOOrder.PriceGroupCode.Value
        SOperation.ClientCompanyCode.Value=SOOrder.ClientCompanyCode.Value
        SOperation.ClientCode.Value=SOOrder.Client_Code.Value
        SOperation.OrderCompanyCode.Value=SOOrder.OrderCompanyCode.Value
        SOperation.OrderCode.Value=SOOrder.Order_Code.Value
        SOperation.StartValidityDate.Value=SOOrder.StartValidityDate.Value
        SOperation.EndValidityDate.Value=SOOrder.EndValidityDate.Value
        SOperation.NumFirstTicket=SOOrder.NumFirstTicket
        SOperation.NumControlTicket=SOOrder.NumControlTicket
        SOperation.LinkQuantity=SOOrder.LinkQuantity
        SOperation.NumberOfUnit=SOOrder.NumberOfUnit
        SOperation.Deposit.Value=SOOrder.Deposit.Value
        SOperation.CurrencyCode.Value=SOOrder.MainCurrencyCode.Value
        SOperation.MainInternalRef = SOOrder.MainInternalRef
        SOperation.InternalRef=SOOrder.InternalRef
        SOperation.SCashState_InternalRef.Value=SOOrder.SCashState_InternalRef.Value
        If (Order Is Nothing = False) AndAlso (Order.ContractCustomer_Code.Value <> "") Then
            SOperation.ContractCustomerCode.Value=Order.ContractCustomer_Code.Value
        Else
            ' The code is cleared before the lookup so that a client not found gives an empty
            ' contract code instead of a leftover value.
            TmpClient.ContractCustomer_Code.Value = ""
            GGC.FindClient(SOOrder.ClientCompanyCode, SOOrder.Client_Code, TmpClient)
            SOperation.ContractCustomerCode.Value=TmpClient.ContractCustomer_Code.Value
        End If
        If (Order Is Nothing = False) AndAlso (Order.Voucher.Value <> "") Then SOperation.Voucher.Value=Order.Voucher.Value
    End Sub

    ''' <summary>
    ''' Turns a copied order line into its reversal. For example, amount 50 and quantity 2 become
    ''' -50 and -2, and CurrencyAmount also becomes -50 because it is copied from the negated main
    ''' amount. The line is stamped with the current cash desk, model and cashier. Main lines
    ''' (MainInternalRef 0) become booking-deposit cancels, and sub lines become distribute-deposit
    ''' cancels.
    ''' </summary>
    Private Sub MakeCancelSOperation(ByRef TmpSOperation As GSale.GSOperation)
        TmpSOperation.Amount.Value = - TmpSOperation.Amount.Value
        TmpSOperation.CurrencyAmount.Value = TmpSOperation.Amount.Value
        TmpSOperation.Quantity = - TmpSOperation.Quantity
        TmpSOperation.CashDeskCode.Value = UI.CashDesk.Code.value
        TmpSOperation.CashDeskModelCode.Value = UI.CashDeskModel.Code.value
        TmpSOperation.UserCode.Value = UI.Cashier.Code.value
        TmpSOperation.OperationType = IIf(TmpSOperation.MainInternalRef = 0, EOperation.EOTCancelBookingDeposit, EOperation.EOTCancelDistributeDeposit)
    End Sub

    ''' <summary>
    ''' Adds every line of GGC.Order to the current sale transaction as new sale operations, inside
    ''' one GSL and GGC transaction pair. It needs IsOrderAllowed and a loaded order. Errors come
    ''' from GB.Error and are shown once at the end.
    ''' </summary>
    Private Function OrderToSale() As Boolean
        Dim LocalResult As Boolean
        Dim LocalSOOrder As GGCLient.GSOOrder
        LocalSOOrder = New GGCLient.GSOOrder
        Dim ContinueSOOrder As Boolean
        Dim LocalSOperation As GSale.GSOperation
        LocalSOperation = New GSale.GSOperation
        Dim NumL As Short
        Dim InternalRefMain As Double
        Dim LocalContract As GData.GContractCustomer
        LocalContract = New GData.GContractCustomer
        LocalResult=IsOrderAllowed
        If LocalResult Then LocalResult=(GGC.Order Is Nothing=False)
        ' AndAlso keeps GGC.Order from being read when no order is loaded. The order's contract
        ' customer takes priority over the client's.
        If (LocalResult) AndAlso ((GGC.Client.ContractCustomer_Code.Value<>"") Or (GGC.Order.ContractCustomer_Code.Value<>"")) Then
            If GGC.Order.ContractCustomer_Code.Value<>"" Then
                ' A contract that cannot be found sets LocalResult to False, which stops the whole
                ' load and shows the error.
                LocalResult=GD.FindContractCustomer(GGC.Order.ContractCustomer_CompanyCode, GGC.Order.ContractCustomer_Code, LocalContract)
            Else
                LocalResult=GD.FindContractCustomer(GGC.Client.ContractCustomer_CompanyCode, GGC.Client.ContractCustomer_Code, LocalContract)
            End If
            ' Contracts flagged for order entry or vouchers use the order code as the sale
            ' voucher, both on screen and in SOperation.
            If LocalResult AndAlso (LocalContract.OrderEntry.Value or LocalContract.NumberOfVoucher.Value) Then
                frmSale.DefInstance.mskVoucher.Text=GGC.Order.Code.Value
                SOperation.Voucher.Value=GGC.Order.Code.Value
            End If
                
        End If
        If LocalResult Then
            LocalResult=GSL.BeginTransaction
            LocalResult=GGC.BeginTransaction
            ' New lines get consecutive references after SOperation.InternalRef. For a base of 100
            ' and three order lines, they get 101, 102 and 103, and afterwards
            ' SOperation.InternalRef becomes 103 so later sale lines continue from there.
            LocalSOperation.InternalRef=SOperation.InternalRef
            NumL=0
            ContinueSOOrder = GGC.Order.FindFirstSOOrder(LocalSOOrder)
            Do While ContinueSOOrder = True
                If (LocalResult = True) Then
                    NumL+=1
                    CopySOOrderToSOperation(GGC.Order, LocalSOOrder, LocalSOperation)
                    LocalSOperation.InternalRef = SOperation.InternalRef + NumL
                    ' NumberOfUnit is zeroed and the client and order codes are overwritten with
                    ' those of GGC.Order and GGC.Client, whatever the stored line held.
                    LocalSOperation.NumberOfUnit = 0
                    LocalSOperation.TransactionCode  = SOperation.TransactionCode
                    LocalSOperation.Label.Value="" & vbCrLf & LocalSOOrder.TicketLabel.Value
                    LocalSOperation.OrderCode.Value = GGC.Order.Code.Value
                    LocalSOperation.OrderCompanyCode.Value = GGC.Order.CompanyCode.Value
                    LocalSOperation.ClientCompanyCode.Value = GGC.Client.CompanyCode.Value
                    LocalSOperation.ClientCode.Value = GGC.Client.Code.Value
                    LocalSOperation.Amountlabel.Value=GD.MainCurrency.FormatCurr(LocalSOperation.Amount.Value)
                    LocalSOperation.MainInternalRef = IIf(LocalSOOrder.MainInternalRef = 0, 0, InternalRefMain)
                    ' Main lines become ticket sales, and sub lines become deposit distributions
                    ' linked to the last main line. The linking works the same way as in
                    ' SaleToOrder.
                    LocalSOperation.OperationType = IIf(LocalSOOrder.MainInternalRef = 0, EOperation.EOTTicketSale, EOperation.EOTDistributeDeposit)
                    If LocalSOperation.MainInternalRef = 0 Then InternalRefMain = LocalSOperation.InternalRef
                    LocalResult=MGUISale.AddNewUpdateSOperation(LocalSOperation, EAddNewUpdateSOperation.EAddNewMode, False)
                End If
                ' More-info copying runs only while every previous step succeeded. The enumeration
                ' of order lines still continues to its end.
                If LocalResult =True Then LocalResult =CopyMoreInfoOrderToSale(LocalSOOrder, LocalSOperation)
                ContinueSOOrder = GGC.Order.FindNextSOOrder(LocalSOOrder)
            Loop
            If LocalResult Then SOperation.InternalRef=SOperation.InternalRef + NumL
            Call GSL.EndTransaction(LocalResult)
            Call GGC.EndTransaction(LocalResult)
        End If
        If LocalResult = False Then GUI.GErrorMessage.Display(GB.Error, True)
        OrderToSale = LocalResult
    End Function

    ''' <summary>
    ''' Gives the loaded order's code to SClient through BasicGetOrder, but only while orders are
    ''' allowed.
    ''' </summary>
    Public Function GetOrder(ByRef SClient As GSClient) As Boolean
        If IsOrderAllowed = False Then
            GetOrder = False
        Else
            GetOrder = BasicGetOrder(SClient)
        End If
    End Function

    ''' <summary>
    ''' Needs both an order and a client in GGC. Only the order code is copied.
    ''' </summary>
    Public Function BasicGetOrder(ByRef SClient As GSClient) As Boolean
        If (GGC.Order Is Nothing) or (GGC.Client Is Nothing) Then
            BasicGetOrder = False
        Else
            SClient.OrderCode.Value = GGC.Order.Code.Value
            BasicGetOrder = True
        End If
    End Function

    ''' <summary>
    ''' When an order is loaded, this leaves it. The sale context is restored, GGC.Order is dropped
    ''' and the screen goes back to ticket sale. It returns True only when an order was left.
    ''' </summary>
    Public Function TapeEchap() As Boolean
        TapeEchap=False
        If (IsOrderAllowed) AndAlso (GGC.Order Is Nothing = False) Then
            SetContextSale
            GGC.Order =Nothing
            frmSale.DefInstance.UpdateOperationType(EOperation.EOTTicketSale, True)
            TapeEchap=True
        End If
    End Function


    ''' <summary>
    ''' Drops the loaded order at the start of a new transaction. AutomaticInvoicing is restored
    ''' only if an order was being modified, since only then did SetContextOrder save it.
    ''' mvarModifyingOrder itself stays set.
    ''' </summary>
    Public Function NewTransaction() As Boolean
        NewTransaction=False
        If (IsOrderAllowed) And (frmSale.DefInstance.FirstTime = False) Then
            GGC.Order =Nothing
            If ModifyingOrder Then SConfig.AutomaticInvoicing = SConfigAutomaticInvoicingSaved
            NewTransaction=True
        End If
    End Function

    ''' <summary>
    ''' Reloads the order behind an existing transaction. The order code is read from the
    ''' transaction's first operation, and the search is closed at once. The order is then found in
    ''' the EOWOrder table under UI.CompanyCode, and order context is set only if the order is
    ''' found. GGC.Order is replaced even when the search fails.
    ''' </summary>
    Public Function Restart(ByRef TransactionCode As Integer) As Boolean
        Dim LocalSOperation As GSale.GSOperation
        LocalSOperation = New GSale.GSOperation
        Dim LocalOrderCode As GBasic.GBString
        LocalOrderCode = New GBasic.GBString
        Restart = False
        If IsOrderAllowed Then
            Restart=GSL.SCashState.FindFirstSOperationFromTransaction(TransactionCode, True, LocalSOperation)
            Call GSL.EndFindSOperationFromTransaction
            If Restart = True Then
                LocalOrderCode.Value = LocalSOperation.OrderCode.Value
                GGC.Order = New GGCLient.GOrder
                Restart=GGC.Order.Find(GGCLient.GDeclaration.EOrderWorkTable.EOWOrder, UI.CompanyCode, LocalOrderCode)
                If Restart then SetContextOrder
            End IF
        End If
    End Function

    ''' <summary>
    ''' Switches the sale into order mode. Automatic invoicing is turned off, the order code goes
    ''' into SOperation, the UI goes to the adjustment mode, payment types are reloaded and the
    ''' cash-desk configuration menu is locked. The saved values are overwritten on each call, so a
    ''' second call before restoring saves the overridden False and EUISMAdj.
    ''' </summary>
    Private Sub SetContextOrder()
        SConfigAutomaticInvoicingSaved = SConfig.AutomaticInvoicing
        SConfig.AutomaticInvoicing = False
        mvarModifyingOrder=True
        SOperation.OrderCode.Value = GGC.Order.Code.Value
        UICurrentModeSaved = UI.CurrentMode
        UI.CurrentMode = GDeclaration.EUISaleMode.EUISMAdj
        ' Payment types are reloaded after the order code is set because MakeQueryPaymentType
        ' restricts them only while SOperation.OrderCode is not empty.
        frmSale.DefInstance.LoadPaymentType()
        frmSale.DefInstance.mnuCashDeskConfig.Enabled = False
    End Sub

    ''' <summary>
    ''' Undoes the order-specific part of SetContextOrder. AutomaticInvoicing is not restored here;
    ''' NewTransaction does that. The menu is re-enabled according to the cashier's
    ''' "SSSaleConfiguration" right rather than to its earlier state.
    ''' </summary>
    Private Sub SetContextSale()
        SOperation.OrderCode.Value = ""
        UI.CurrentMode = UICurrentModeSaved
        frmSale.DefInstance.mnuCashDeskConfig.Enabled = UI.Cashier.Allow("SSSaleConfiguration")
    End Sub

    ''' <summary>
    ''' Copies the order code of the transaction's first operation into SClient. The search is
    ''' closed only when an operation was found.
    ''' </summary>
    Public Function InitOrder(ByRef TransactionCode As Integer, ByRef SClient As GSClient) As Boolean
        Dim LocalSOperation As GSale.GSOperation
        LocalSOperation = New GSale.GSOperation
        Dim LocalOrderCode As GBasic.GBString
        LocalOrderCode = New GBasic.GBString
        InitOrder = IsOrderAllowed
        If InitOrder Then
            InitOrder = GSL.SCashState.FindFirstSOperationFromTransaction(TransactionCode, False, LocalSOperation)
            If InitOrder then
                SClient.OrderCode.Value = LocalSOperation.OrderCode.Value
                Call GSL.EndFindSOperationFromTransaction
            End If
        End If
    End Function

    ''' <summary>
    ''' When the sale belongs to an order, this builds a PaymentType query limited to the configured
    ''' order end payment type, using the condition text from VBToSQLEgal. Otherwise it returns
    ''' False and Req is left untouched.
    ''' </summary>
    Public Function MakeQueryPaymentType(ByRef Req As String) As Boolean
        MakeQueryPaymentType = IsOrderAllowed
        If MakeQueryPaymentType Then MakeQueryPaymentType = SOperation.OrderCode.Value<>""
        If MakeQueryPaymentType Then
            Req = "SELECT Code, Label, Tape, SelectCurrency FROM PaymentType"
            Req = Req & " WHERE Code" & GGC.CConfig.OrderEndPaymentType.VBToSQLEgal
        End If
    End Function

    ''' <summary>
    ''' Writes one auto-print file per payment order. The credit payment type must be found first,
    ''' and the loop stops at the first payment that fails.
    ''' </summary>
    Private Function CreatePaymentFiles(ByRef Payments As GGCLient.GCollectionGPaymentOrder) As Boolean
        Dim ContinueOK As Boolean
        Dim TmpPaymentOrder As GGCLient.GPaymentOrder
        Dim CreditPaymentType As GData.GPaymentType
        CreditPaymentType = New GData.GPaymentType
        ContinueOK=GD.FindPaymentType(GGC.CConfig.OCreditPayment_CompanyCode, GGC.CConfig.OrderCreditPaymentType, CreditPaymentType)
        If ContinueOK Then
            For Each TmpPaymentOrder In Payments
                ContinueOK=WritePayments(TmpPaymentOrder, CreditPaymentType)
                If ContinueOK = False Then Exit For
            Next TmpPaymentOrder
        End If
        CreatePaymentFiles=ContinueOK
    End Function

    ''' <summary>
    ''' Writes two opposite payment sections for one payment order into a file named after its code.
    ''' Payment_Operation1 uses the credit payment type with sign -Rate, and Payment_Operation2 uses
    ''' the order's payment type with sign +Rate. Rate is 1 while encashing and -1 otherwise. For an
    ''' amount of 100, encashing writes -100 then +100, and a cancel writes +100 then -100.
    ''' </summary>
    Private Function WritePayments(ByRef TmpPaymentOrder As GGCLient.GPaymentOrder, ByRef CreditPaymentType As GData.GPaymentType) As Boolean
        Dim FilePath As String = ""
        Dim LocalClient As New GGCLient.GClient
        Dim ContinueOK As Boolean
        Dim TmpPaymentType As New GData.GPaymentType
        Dim TmpSOperation As New GSale.GSOperation
        Dim Rate As Short
        Dim TmpCurrency As New GData.GCurrency
        Dim MainCurr As New GData.GCurrency
        Dim TmpAmountMainCurr As Double
        ContinueOK=GD.FindPaymentType(TmpPaymentOrder.Payment_CompanyCode, TmpPaymentOrder.PaymentTypeCode, TmpPaymentType)
        If ContinueOK Then
            ' The payment order's own contract code wins. Otherwise the client's contract code is
            ' used, and it is cleared first so that a client not found leaves it empty.
            If TmpPaymentOrder.ContractCustomer_Code.Value<>"" Then
                TmpSOperation.ContractCustomerCode.Value=TmpPaymentOrder.ContractCustomer_Code.Value
            Else
                LocalClient.ContractCustomer_Code.Value = ""
                Call GGC.FindClient(TmpPaymentOrder.CompanyCode, TmpPaymentOrder.Client_Code, LocalClient)
                TmpSOperation.ContractCustomerCode.Value=LocalClient.ContractCustomer_Code.value
            End If
            FilePath=SMAutoPrint.GetWaitPath & "\" & TmpPaymentOrder.Code.Value & ".txt"
            TmpSOperation.OperationType = EOperation.EOTCash
            TmpSOperation.TicketCompanyCode.Value = UI.CompanyCode.Value
            TmpSOperation.MainCurrencyCode.Value = GD.MainCurrency.Code.Value
            TmpSOperation.ClientCompanyCode.Value = TmpPaymentOrder.CompanyCode.Value
            TmpSOperation.ClientCode.Value=TmpPaymentOrder.Client_Code.Value
            Rate = IIf(EncashingPaymentOrder, 1, -1)
        End if
        ' AndAlso skips the currency lookups once an earlier step has failed. A principal-currency
        ' payment type uses GD.MainCurrency directly.
        If TmpPaymentType.PrincipalCurrency.Value Then TmpCurrency = GD.MainCurrency Else ContinueOK=ContinueOK AndAlso GD.FindCurrency(TmpPaymentOrder.Currency_CompanyCode, TmpPaymentOrder.CurrencyCode, TmpCurrency)
        If CreditPaymentType.PrincipalCurrency.Value Then MainCurr= GD.MainCurrency Else ContinueOK=ContinueOK AndAlso GD.FindCurrency(CreditPaymentType.DefaultCurrency_CompanyCode, CreditPaymentType.DefaultCurrency, MainCurr)
        ' Converts the amount from the main currency into the credit payment type's currency
        ' (MainCurr), giving the CurrencyAmount of the first section.
        If ContinueOK Then ContinueOK=GD.MainCurrency.Convert(TmpPaymentOrder.Amount.Value, MainCurr, TmpAmountMainCurr)
        ' The print type and culture headers are written before any operation section.
        If ContinueOK Then ContinueOK = SMAutoPrint.WriteAutoPrintType(FilePath, EAutoPrintType.EAPTStd)
        If ContinueOK Then ContinueOK=SMAutoPrint.WriteCulture(FilePath, "fr-FR")
        If ContinueOK Then
            TmpSOperation.CurrencyCode.Value=MainCurr.Code.Value
            TmpSOperation.PaymentTypeCode.Value=CreditPaymentType.Code.Value
            TmpSOperation.TicketLabel.Value=CreditPaymentType.Label.Value
            ' Amount is rounded to the main currency's precision, while CurrencyAmount is rounded
            ' to the credit currency's precision.
            TmpSOperation.Amount.Value = -1 * Rate * GB.RoundDoubleWithPrecisionSym(TmpPaymentOrder.Amount.Value, GD.MainCurrency.CurrencyPrecision.Value)
            TmpSOperation.CurrencyAmount.Value = -1 * Rate * GB.RoundDoubleWithPrecisionSym(TmpAmountMainCurr, MainCurr.CurrencyPrecision.Value)
            TmpSOperation.Difference.Value = -1 * Rate * TmpPaymentOrder.Difference.Value
            ContinueOK = GSL.WriteSOperationToFile(FilePath, "Payment_Operation1", TmpSOperation, "fr-FR")
        End If
        If ContinueOK Then
            TmpSOperation.CurrencyCode.Value=TmpPaymentOrder.CurrencyCode.Value
            TmpSOperation.PaymentTypeCode.Value=TmpPaymentType.Code.Value
            TmpSOperation.TicketLabel.Value=TmpPaymentType.Label.Value
            TmpSOperation.Amount.Value = Rate * GB.RoundDoubleWithPrecisionSym(TmpPaymentOrder.Amount.Value, GD.MainCurrency.CurrencyPrecision.Value)
            ' The second section keeps the payment order's own currency amount and currency code
            ' without conversion.
            TmpSOperation.CurrencyAmount.Value = Rate * TmpPaymentOrder.CurrencyAmount.Value
            TmpSOperation.Difference.Value = Rate * TmpPaymentOrder.Difference.Value
            ContinueOK = GSL.WriteSOperationToFile(FilePath, "Payment_Operation2", TmpSOperation, "fr-FR")
        End If

        WritePayments = ContinueOK
    End Function

    ''' <summary>
    ''' True only when SMClient.MoreInfoNotAutorised returns True for the record's code and GGC maps
    ''' that more-info record to the client photo field. When the mapping lookup fails, the result
    ''' is False.
    ''' </summary>
    Private Function IsSMIOrderPhotoClient(TmpSMIOrder As GGCLient.GSMIOrder) As Boolean
        Dim TmpInfoClient As GGCLient.GDeclaration.EInfoClient
        If SMClient.MoreInfoNotAutorised(TmpSMIOrder.MoreInfoCode) = False Then
            IsSMIOrderPhotoClient = False
            Exit Function
        End If
        If GGC.FindInfoClientCorrespondToMI(TmpSMIOrder.MoreInfoCompanyCode, TmpSMIOrder.MoreInfoCode, TmpInfoClient) = True Then
            IsSMIOrderPhotoClient = (TmpInfoClient = GGCLient.GDeclaration.EInfoClient.EICPhoto)
        Else
            IsSMIOrderPhotoClient = False
        End If
    End Function


    ''' <summary>
    ''' Writes one auto-print file per order in GGC.CancelOrderList, each file deleted and rewritten
    ''' from scratch. Each order line becomes a reversed sale section, and its more-info records are
    ''' written with Quantity -1. A single credit payment section for the negated total is then
    ''' added. For lines of 30 and 20, the file holds sale sections of -30 and -20 and a payment of
    ''' -50.
    ''' </summary>
    Private Function CreateCancelOrderFiles() As Boolean
        Dim Order As GGCLient.GOrder
        Dim SOOrder As GGCLient.GSOOrder
        SOOrder = New GGCLient.GSOOrder
        Dim SMIOrder As GGCLient.GSMIOrder
        SMIOrder = New GGCLient.GSMIOrder
        Dim SMI As GSale.GSSaleMoreInfo
        SMI = New GSale.GSSaleMoreInfo
        Dim SOperation As GSale.GSOperation
        Dim ContinueOK, ContinueSOOrder, ContinueSMIOrder As Boolean
        Dim NumO, NumSMI, NumSOOrder As Short
        Dim TotalAmount As Double
        Dim ContractCustomerCode As String = ""
        Dim BasicFile As GBasic.GBasicFile
        Dim CreditPayType As GData.GPaymentType
        CreditPayType = New GData.GPaymentType
        Dim CreditCurr As GData.GCurrency = Nothing
        Dim CreditAmount As Double
        BasicFile = New GBasic.GBasicFile
        ContinueOK=GD.FindPaymentType(GGC.CConfig.OCreditPayment_CompanyCode, GGC.CConfig.OrderCreditPaymentType, CreditPayType)
        If ContinueOK Then
            If CreditPayType.PrincipalCurrency.Value Then
                ' A principal-currency credit type reuses GD.MainCurrency. Any other type looks up
                ' its default currency, and a failed lookup stops all files.
                CreditCurr = GD.MainCurrency
            Else
                CreditCurr = New GData.GCurrency
                ContinueOK=GD.FindCurrency(CreditPayType.DefaultCurrency_CompanyCode, CreditPayType.DefaultCurrency, CreditCurr)
            End If
        End If
        If ContinueOK = True Then
            For NumO = 1 To GGC.CancelOrderList.Count
                Order = GGC.CancelOrderList(NumO)
                BasicFile.Path = SMAutoPrint.GetWaitPath & "\" & Order.Code.Value & ".txt"
                BasicFile.Delete
                SMAutoPrint.WriteAutoPrintType(BasicFile.Path, EAutoPrintType.EAPTStd)
                SMAutoPrint.WriteCulture(BasicFile.Path, "fr-FR")
                TotalAmount = 0
                ' NumSMI runs across the whole order rather than per line, so the
                ' MoreInfo_Operation sections are numbered 1..n over all lines.
                NumSMI = 1
                NumSOOrder = 1
                ContinueSOOrder = Order.FindFirstSOOrder(SOOrder)
                Do While ContinueSOOrder = True
                    SOperation = New GSale.GSOperation
                    TotalAmount += SOOrder.Amount.Value
                    CopySOOrderToSOperation(Nothing, SOOrder, SOperation)
                    ' The contract code kept for the payment section is the one from the last line
                    ' read.
                    ContractCustomerCode = SOperation.ContractCustomerCode.Value
                    Call MakeCancelSOperation(SOperation)
                    ContinueOK=GSL.WriteSOperationToFile(BasicFile.Path, "Sale_Operation" & NumSOOrder, SOperation, "fr-FR")
                    ContinueSMIOrder = SOOrder.FindFirstSMIOrder(SMIOrder)
                    Do While ContinueSMIOrder = True
                        SMI.Store.Value=True
                        SMI.Quantity=-1
                        SMI.SCashState_InternalRef.Value=SOOrder.SCashState_InternalRef.Value
                        Call CopySMIOrderToSSaleMoreInfo(SMIOrder, SMI)
                        ContinueOK =  GSL.WriteMoreInfoToFile(BasicFile.Path, "MoreInfo_Operation" & NumSMI, SMI, "fr-FR")
                        ContinueSMIOrder = SOOrder.FindNextSMIOrder(SMIOrder)
                        NumSMI +=  1
                    Loop
                    NumSOOrder +=  1
                    ContinueSOOrder=Order.FindNextSOOrder(SOOrder)
                Loop
                ' The conversion and the payment section are skipped when the lines total 0, so
                ' such a file holds only sale sections.
                If TotalAmount <> 0 Then
                   ContinueOK=CreditCurr.Convert(TotalAmount, GD.MainCurrency, CreditAmount)
                End If
                If (ContinueOK = True) and (TotalAmount <> 0) Then
                    SOperation = New GSale.GSOperation
                    SOperation.OperationType = EOperation.EOTPayment
                    SOperation.Amount.Value = -TotalAmount
                    SOperation.CurrencyAmount.Value = -CreditAmount
                    SOperation.ContractCustomerCode.Value = ContractCustomerCode
                    ' Client and order codes for the payment section come from SOOrder as the loop
                    ' left it.
                    SOperation.ClientCompanyCode.Value = SOOrder.ClientCompanyCode.Value
                    SOperation.ClientCode.Value = SOOrder.Client_Code.Value
                    SOperation.OrderCompanyCode.Value = SOOrder.OrdercompanyCode.Value
                    SOperation.OrderCode.Value = SOOrder.Order_Code.Value
                    SOperation.MainCurrencyCode.Value = GD.MainCurrency.Code.Value
                    SOperation.CurrencyCode.Value= CreditCurr.Code.Value
                    SOperation.TicketLabel.Value = CreditPayType.Label.Value
                    SOperation.TicketCompanyCode.Value = UI.CompanyCode.Value
                    SOperation.PaymentTypeCode.Value = CreditPayType.Code.Value
                    ContinueOK = GSL.WriteSOperationToFile(BasicFile.Path, "Payment_Operation1", SOperation, "fr-FR")
                End If
             Next NumO
        End if
        CreateCancelOrderFiles = ContinueOK
    End function

    ''' <summary>
    ''' Writes edition files for the edit or re-edit list. Consecutive lines with the same order
    ''' code share one file, and NbFiles counts the files. Lines of one order must be contiguous:
    ''' for [O1, O1, O2] it writes 2 files, while for [O1, O2, O1] the third line starts O1's file
    ''' again and deletes it first. After the last line of each order, a cash section for the order
    ''' total in the credit currency is added.
    ''' </summary>
    Private Function CreateEditionFiles(ByRef NbFiles As Short) As Boolean
        Dim TmpClient As GGCLient.GClient
        TmpClient = New GGCLient.GClient
        Dim ContinueOK As Boolean
        Dim NumSO As Short
        Dim SOperation As GSale.GSOperation
        SOperation = New GSale.GSOperation
        Dim SOOrder As GGCLient.GSOOrder
        Dim ContinueSMIOrder, LastSOOrder As Boolean
        Dim Order As GGCLient.GOrder
        Order = New GGCLient.GOrder
        Dim SMIOrder As GGCLient.GSMIOrder
        SMIOrder = New GGCLient.GSMIOrder
        Dim SMI As GSale.GSSaleMoreInfo
        SMI = New GSale.GSSaleMoreInfo
        Dim NumSOOrder, NumSOperation As Integer
        Dim TotalAmount As Double
        Dim ContractCustomerCode As String
        Dim CreditPayType As GData.GPaymentType
        CreditPayType = New GData.GPaymentType
        Dim CreditCurr As GData.GCurrency = Nothing
        Dim CreditAmount As Double
        Dim BasicFile As GBasic.GBasicFile
        BasicFile = New GBasic.GBasicFile
        Dim TmpList As GGCLient.GCollectionGSOOrder = Nothing
        GetEditList(TmpList)
        ContinueOK=GD.FindPaymentType(GGC.CConfig.OCreditPayment_CompanyCode, GGC.CConfig.OrderCreditPaymentType, CreditPayType)
        If ContinueOK Then
            If CreditPayType.PrincipalCurrency.Value Then
                CreditCurr = GD.MainCurrency
            Else
                CreditCurr = New GData.GCurrency
                ContinueOK=GD.FindCurrency(CreditPayType.DefaultCurrency_CompanyCode, CreditPayType.DefaultCurrency, CreditCurr)
            End If
        End If
        If ContinueOK Then
            NbFiles=0
            For NumSO = 1 To TmpList.Count
                SOOrder = TmpList(NumSO)
                ' The first line always starts a file because Order starts out with an empty code.
                ' Order.Find then loads the order whose code names the file.
                If SOOrder.Order_Code.Value <> Order.Code.Value Then
                    NbFiles +=  1
                    ContinueOK=Order.Find(SOOrder.WorkTable, SOOrder.OrderCompanyCode, SOOrder.Order_Code)
                    NumSOperation = 1
                    NumSOOrder = 1
                    TotalAmount = 0
                    BasicFile.Path = SMAutoPrint.GetWaitPath & "\" & Order.Code.Value & ".txt"
                    BasicFile.Delete
                    SMAutoPrint.WriteAutoPrintType(BasicFile.Path, EAutoPrintType.EAPTStd)
                    SMAutoPrint.WriteCulture(BasicFile.Path, "fr-FR")
                End If
                SOperation.ClientCompanyCode.Value=SOOrder.ClientCompanyCode.Value
                SOperation.ClientCode.Value=SOOrder.Client_Code.Value
                ' The client codes and a fresh InternalRef are set before the more-info loop,
                ' because ShowPhoto receives this SOperation together with each photo record.
                SOperation.InternalRef = GB.InternalRef
                ContinueSMIOrder=SOOrder.FindFirstSMIOrder(SMIOrder)
                Do while ContinueSMIOrder = True
                    SMI.Quantity = 1
                    SMI.Store.Value = True
                    SMI.SCashState_InternalRef.Value=SOOrder.SCashState_InternalRef.Value
                    Call CopySMIOrderToSSaleMoreInfo(SMIOrder, SMI)
                    If IsSMIOrderPhotoClient(SMIOrder) Then GGlobal.SMPhoto.ShowPhoto(SOperation, SMI, True)
                    ContinueOK =  GSL.WriteMoreInfoToFile(BasicFile.Path, "MoreInfo_Operation" & NumSOperation, SMI, "fr-FR")
                    ContinueSMIOrder=SOOrder.FindNextSMIOrder(SMIOrder)
                    NumSOperation +=  1
                Loop
                TotalAmount += SOOrder.Amount.value
                Call CopySOOrderToSOperation(Order, SOOrder, SOperation)
                ContractCustomerCode = SOperation.ContractCustomerCode.Value
                ' CurrencyAmount is set to the line's main amount, and the operation type follows
                ' the main/sub rule: ticket sale for main lines, deposit distribution for sub
                ' lines.
                SOperation.CurrencyAmount.Value=SOOrder.Amount.Value
                SOperation.OrderCompanyCode.Value=SOOrder.OrderCompanyCode.Value
                SOperation.OrderCode.Value=SOOrder.Order_Code.Value
                SOperation.OperationType = IIf(SOOrder.MainInternalRef = 0, EOperation.EOTTicketSale, EOperation.EOTDistributeDeposit)
                ContinueOK=GSL.WriteSOperationToFile(BasicFile.Path, "Sale_Operation" & NumSOOrder, SOperation, "fr-FR")
                NumSOOrder +=  1
                If ContinueOK = True Then
                    LastSOOrder =  True
                    ' Looks ahead one line. The order is complete when this is the last list entry
                    ' or the next entry carries another order code.
                    If NumSO < TmpList.Count Then LastSOOrder = TmpList(NumSO + 1).Order_Code.Value <> Order.Code.Value
                    If (LastSOOrder = True) And (TotalAmount <>0) Then
                        ContinueOK=CreditCurr.Convert(TotalAmount, GD.MainCurrency, CreditAmount)
                        If ContinueOK = True Then
                            ' A new object holds the payment, and the next order lines reuse it.
                            ' Unlike the cancel file, the total is written as a positive cash
                            ' amount with Difference 0.
                            SOperation = New GSale.GSOperation
                            SOperation.OperationType = EOperation.EOTCash
                            SOperation.Amount.Value = TotalAmount
                            SOperation.ContractCustomerCode.Value=ContractCustomerCode
                            SOperation.ClientCompanyCode.Value = SOOrder.ClientCompanyCode.Value
                            SOperation.ClientCode.Value = SOOrder.Client_Code.Value
                            SOperation.OrderCompanyCode.Value = SOOrder.OrdercompanyCode.Value
                            SOperation.OrderCode.Value = SOOrder.Order_Code.Value
                            SOperation.MainCurrencyCode.Value = GD.MainCurrency.Code.Value
                            SOperation.CurrencyCode.Value= CreditCurr.Code.Value
                            SOperation.CurrencyAmount.Value = CreditAmount
                            SOperation.Difference.Value = 0
                            SOperation.TicketLabel.Value = CreditPayType.Label.Value
                            SOperation.TicketCompanyCode.Value = UI.CompanyCode.Value
                            SOperation.PaymentTypeCode.Value = CreditPayType.Code.Value
                            ContinueOK = GSL.WriteSOperationToFile(BasicFile.Path, "Payment_Operation1", SOperation, "fr-FR")
                        End If
                    End If
                End If
             Next NumSO
        End if
        CreateEditionFiles = ContinueOK
    End function

    ''' <summary>
    ''' Finishes one printed edition file. The file's prefix is taken as the order code, and every
    ''' list line of that order is updated with NumFirstTicket and RealNumberOfPrinted read back
    ''' from the file. An order still in the EOWOrder table is transferred to EOWAffected, and the
    ''' file is deleted on success. It does nothing unless editing or re-editing is flagged.
    ''' </summary>
    Public Function EndEdition(ByRef FilePath As String) As Boolean
        Dim BasicFile As New GBasic.GBasicFile
        Dim ContinueOK As Boolean
        Dim Conf As GBasic.GConfig
        Conf = New GBasic.GConfig
        Dim TmpSOperation As New GSale.GSOperation
        Dim Order As GGCLient.GOrder = Nothing
        Dim SOOrder As New GGCLient.GSOOrder
        Dim NumSO As Short
        Dim TmpString As New GBasic.GBString
        Dim NumOperation As Short
        Dim WBuffer As String = ""
        Dim TmpList As GGCLient.GCollectionGSOOrder = Nothing
        ContinueOK=True
        If (EditingOrder) Or (ReeditingOrder) Then
            GetEditList(TmpList)
            Call Conf.Init(FilePath)
            BasicFile.Path = FilePath
            TmpString.Value = BasicFile.GetPrefix
            Call GGC.BeginTransaction()
            For NumSO = 1 To TmpList.Count
                ' NumOperation counts only the lines of this order, so section N matches the Nth
                ' line of the order. This mirrors the per-order numbering from 1 in
                ' CreateEditionFiles.
                If TmpList(NumSO).Order_Code.Value = TmpString.Value Then
                    SOOrder = TmpList(NumSO)
                    NumOperation +=  1
                    If Order Is Nothing Then
                        Order = New GGCLient.GOrder
                        ContinueOK=Order.Find(SOOrder.WorkTable, SOOrder.CompanyCode, TmpString)
                        If ContinueOK = False Then Exit For
                    End If
                    ' Missing keys give the defaults "0" and "-2". CInt and CShort throw if the
                    ' file holds a non-numeric value.
                    Conf.ReadString("Sale_Operation" & NumOperation, "NumFirstTicket", "0", WBuffer)
                    SOOrder.NumFirstTicket=CInt(WBuffer)
                    Conf.ReadString("Sale_Operation" & NumOperation, "RealNumberOfPrinted", "-2", WBuffer)
                    SOOrder.RealNumberOfPrinted=CShort(WBuffer)
                    ' Each line is stamped with the cash state of the current sale operation.
                    SOOrder.SCashState_InternalRef.Value=SOperation.SCashState_InternalRef.Value
                    ContinueOK=SOOrder.Update(False)
                    If ContinueOK = False Then Exit For
                End If
            Next NumSO
            ' Only orders still in the EOWOrder table are moved, so a re-edited order found in
            ' another table stays where it is.
            If (ContinueOK) AndAlso (Order Is Nothing=False) AndAlso (Order.WorkTable=GGCLient.GDeclaration.EOrderWorkTable.EOWOrder) Then ContinueOK=Order.Transfer(GGCLient.GDeclaration.EOrderWorkTable.EOWAffected, False)
            Call GGC.EndTransaction(ContinueOK)
            If ContinueOK Then ContinueOK=BasicFile.Delete
        End If
        If ContinueOK = False Then GUI.GErrorMessage.Display(GB.Error, True)
        EndEdition=ContinueOK
    End Function

    ''' <summary>
    ''' Moves every cancelled order to the EOWCancelOrder table in one GGC transaction, stopping at
    ''' the first failure. The flag and the list are reset even after a failure, so the recursive
    ''' ShowOrderList does not process them again.
    ''' </summary>
    Private Function EndCancelOrder() As Boolean
        Dim ContinueOK As Boolean
        ContinueOK=True
        If CancelingOrder Then
            Call GGC.BeginTransaction
            For Each TmpOrder As GGCLient.GOrder In GGC.CancelOrderList
                ContinueOK=TmpOrder.Transfer(GGCLient.GDeclaration.EOrderWorkTable.EOWCancelOrder, False)
                If ContinueOK = False Then Exit For
            Next TmpOrder
            mvarCancelingOrder = False
            GGC.CancelOrderList = New GGCLient.GCollectionGOrder
            Call GGC.EndTransaction(ContinueOK)
        End If
        If ContinueOK = False Then GUI.GErrorMessage.Display(GB.Error, True)
        EndCancelOrder=ContinueOK
    End Function

    ''' <summary>
    ''' Moves every encashed payment order to the payment history table in one GGC transaction. The
    ''' flag and the list are reset even after a failure.
    ''' </summary>
    Private Function EndEncash() As Boolean
        Dim ContinueOK As Boolean
        ContinueOK=True
        If EncashingPaymentOrder Then
            GGC.BeginTransaction()
            For Each TmpPayment As GGCLient.GPaymentOrder In GGC.EncashPaymentOrderList
                ContinueOK=TmpPayment.Transfer(GGCLient.GDeclaration.EPaymentOrderWorkTable.EPOWHistoPayment, False)
                If ContinueOK = False Then Exit For
            Next TmpPayment
            mvarEncashingPaymentOrder = False
            GGC.EndTransaction(ContinueOK)
            GGC.EncashPaymentOrderList = New GGCLient.GCollectionGPaymentOrder
        End If
        If ContinueOK = False Then GUI.GErrorMessage.Display(GB.Error, True)
        EndEncash=ContinueOK
    End Function

    ''' <summary>
    ''' Moves every cancelled payment order to the EPOWCancelPayment table in one GGC transaction.
    ''' The flag and the list are reset even after a failure.
    ''' </summary>
    Private Function EndCancelPayment() As Boolean
        Dim ContinueOK As Boolean
        ContinueOK=True
        If CancelingPaymentOrder Then
            GGC.BeginTransaction()
            For Each TmpPayment As GGCLient.GPaymentOrder In GGC.CancelPaymentOrderList
                ContinueOK=TmpPayment.Transfer(GGCLient.GDeclaration.EPaymentOrderWorkTable.EPOWCancelPayment, False)
                If ContinueOK = False Then Exit For
            Next TmpPayment
            mvarCancelingPaymentOrder = False
            GGC.CancelPaymentOrderList = New GGCLient.GCollectionGPaymentOrder
            GGC.EndTransaction(ContinueOK)
        End If
        If ContinueOK = False Then GUI.GErrorMessage.Display(GB.Error, True)
        EndCancelPayment=ContinueOK
    End Function

    ''' <summary>
    ''' Opens the client dialog with card options set from the cashier's rights. AllowOrder is
    ''' passed twice, so GWGC.Init runs twice and IsOrderAllowed is rewritten. When a client is
    ''' chosen, its follow-up report is built and previewed; if building fails, a warning is shown
    ''' instead.
    ''' </summary>
    Public Sub ShowClientFollowup (frm As Form, CompanyCode As GBasic.GBString, Mode As GGCLient.GDeclaration.ECallMode)
        Dim ReportClientFollowup As GReportClient.GReportClientFollowup
        ReportClientFollowup = New GReportClient.GReportClientFollowup
        Dim ShowCard, ShowCancelCard, ShowDeleteCard, ShowCloneCard As Boolean
        ShowCard = UI.Cashier.Allow("SCRMCMUpdateLoyalty")
        ShowCancelCard = UI.Cashier.Allow("SCRMCMBlockCard")
        ShowDeleteCard = UI.Cashier.Allow("SCRMCMDeleteCard")
        ShowCloneCard = UI.Cashier.Allow("SCRMCMCloneCard")
        GWGC.ShowClient(Nothing, CompanyCode, AllowOrder, ShowCard, ShowCancelCard, ShowDeleteCard, ShowCloneCard, AllowOrder, UI.CashDeskModel.Code, Mode, Nothing, "")
        If GGC.Client Is Nothing = False Then
            If ReportClientFollowup.Make(GGC.Client.Code) Then
                ReportClientFollowup.Edit(GGC.Client.Code, GUI.GReportViewer.DestinationEnum.ePreview)
            Else
                Dim TitleMsg As String = MMessage.FindMessage(71, EGSMOrder.EMBExclam)
                GUI.GMessageBox.Exclamation(TitleMsg, MMessage.FindMessage(71, EGSMOrder.EMBExclam1))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the order named by the codes into GGC.Order. While editing, it is searched in the
    ''' EOWOrder table, and while cancelling, in EOWAffected. In any other mode GGC.Order is left
    ''' untouched and the result is False.
    ''' </summary>
    Public Function SetGGCOrder(ByRef OrderCompanyCode As GBasic.GBString, ByRef OrderCode As GBasic.GBString) As Boolean
        Dim LocalResult As Boolean
        LocalResult = False
        If EditingOrder Then
            GGC.Order = New GGCLient.GOrder
            LocalResult = GGC.Order.Find(GGCLient.GDeclaration.EOrderWorkTable.EOWOrder, OrderCompanyCode, OrderCode)
        Else
            If CancelingOrder Then
                GGC.Order = New GGCLient.GOrder
                LocalResult = GGC.Order.Find(GGCLient.GDeclaration.EOrderWorkTable.EOWAffected, OrderCompanyCode, OrderCode)
            End If
        End If
        SetGGCOrder = LocalResult
    End Function

    ''' <summary>
    ''' Editing has priority over re-editing. With neither flag set, list becomes Nothing, so
    ''' callers must check a mode first, as CreateEditionFiles' callers and EndEdition do.
    ''' </summary>
    Private Sub GetEditList(ByRef list As GGCLient.GCollectionGSOOrder)
        If EditingOrder Then
            list = GGC.EditSOOrderList
        Else
            If ReeditingOrder Then
                list = GGC.ReEditSOOrderList
            Else
                list = Nothing
            End If
        End If
    End Sub

End Class
