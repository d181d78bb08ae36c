' Connects the sale screen to the rental module. AllowRental initialises the client and rental
' components and stores the outcome in IsRentalAllowed, which the later public entry points check
' before doing anything. ShowMainRental opens the rental screen. When badge rentals come back, it
' aligns the sale's contract customer and price group with the first one and then runs either the
' return path or the sale path. Both paths encode the card through SCodeRental, which records a
' serial under the key "CTNUM", and add sale lines through the shared GGlobal.SOperation and
' frmSale. NewTransaction, TapeEchap and ShowMainRental clear the current client, while Restart
' and InitClient load one from a stored transaction.
Option Strict Off
Option Explicit On

Imports GData
Imports GDevice
Imports GDevice.GDeclaration
Imports GSale
Imports GSale.GDeclaration
Imports GGRental
Imports GGRental.GDeclaration

Friend Class GSMRental
	''' <summary>
	''' Set only by AllowRental. The public entry points below, except EnabledRental and
	''' ShowMainRental, return False while it is False, and those two also do nothing useful then,
	''' so AllowRental has to run first.
	''' </summary>
	Public IsRentalAllowed As Boolean
	''' <summary>
	''' Stops ShowMainRental from re-entering while the rental screen is open. It is set back to
	''' False once the screen has closed and its results are applied.
	''' </summary>
	Private IsShowMainRental As Boolean
    ''' <summary>
    ''' Late-bound object created only on the SQuery branch of AllowRental. It stays Nothing
    ''' otherwise, or when its Init fails.
    ''' </summary>
    Private GTSKQuery As Object
    Public Function AllowRental() As Boolean
        Dim Result As Boolean
		Result = False
		' And does not short-circuit here, so all four operands are evaluated. Result stays False
		' unless all four hold and the card system code below evaluates to 4.
		If GGlobal.UI.Rental And GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale And GGlobal.UI.Cashier.Allow("SRental") And GGlobal.SMClient.IsClientAllowed = True Then
			' Val returns 0 for non-numeric text, so such a code leaves rental disabled.
			If Val(GGCLientGGCGlobal_definst.GGC.CConfig.CardSystemCode.Value) = 4 Then
				' The SQuery flag decides which Init argument both the client and rental
				' components receive. On the True branch the GTSKQuery object must also start for
				' rental to be allowed.
				If GGlobal.UI.SQuery = False Then
					Result = GGCLientGGCGlobal_definst.GGC.Init(False, "GUISale")
					If Result = True Then
						Result = GGRentalGRentGlobal_definst.GRent.Init(GGlobal.UI.CompanyCode, False)
					End If
				Else
					Result = GGCLientGGCGlobal_definst.GGC.Init(True, "GUISale")
					If Result = True Then
						Result = GGRentalGRentGlobal_definst.GRent.Init(GGlobal.UI.CompanyCode, True)
					End If
					If Result = True Then
						Result = StartGTSKQuery()
					End If
				End If
			End If
		End If
		IsRentalAllowed = Result
        AllowRental = Result
		
	End Function
	
	''' <summary>
	''' Payments and returns never enable the rental action. For other operations the result depends
	''' on whether a client is loaded.
	''' </summary>
	Public Function EnabledRental(ByRef SOperation As GSOperation) As Boolean
        Dim LastOperation As New GSOperation()
        Dim Result As Boolean
		
		Result = False
		If (IsRentalAllowed = True And SOperation.OperationType <> EOperation.EOPPayment) And SOperation.OperationType <> EOperation.EOPReturn Then
			' With no current client, rental is enabled only when the last recorded operation is
			' EOPPrelevement. With a client, any operation type that GSL counts as a sale enables
			' it.
			If GGCLientGGCGlobal_definst.GGC.Client Is Nothing = True Then
                If GSaleGSLGlobal_definst.GSL.FindLastOperation(LastOperation) = True AndAlso LastOperation.OperationType = EOperation.EOPPrelevement Then
                    Result = True
                End If
            Else
                If GSaleGSLGlobal_definst.GSL.IsSaleOperation(SOperation.OperationType) Then
                    Result = True
                End If
            End If
            ' A ticket sale enables rental whatever the client checks above decided, but still
            ' only inside the outer test.
            If SOperation.OperationType = EOperation.EOPSaleTicket Then
                Result = True
            End If
        End If
        EnabledRental = Result
    End Function

    Private Enum ELabel
        EGuarantee
    End Enum

    Public Function ShowMainRental() As Boolean
        Dim Result As Boolean
        Dim RentalChoose As GRental
        Dim LastOperation As New GSOperation()

        Result = False
        ' Returns False without opening anything when rental is not allowed or the screen is
        ' already open.
        If IsRentalAllowed = True And IsShowMainRental = False Then
            IsShowMainRental = True

            With GGlobal.MGUISale

                ' These three collections are filled in step under the key "CTNUM" by SCodeRental.
                ' They are set to Nothing again when the screen closes.
                .MoreInfoCodes = New GBasic.GCollectionString
				.MoreInfoValues = New GBasic.GCollectionGBString
                .MoreInfoStores = New GBasic.GCollectionBoolean

                ' New collections are created so rentals from an earlier session do not carry
                ' over. The rental screen fills them.
                GGRentalGRentGlobal_definst.GRent.BadgeRentals = New GCollectionGRental
                GGRentalGRentGlobal_definst.GRent.ExchangeRentals = New GCollectionGRental
				GGRentalGRentGlobal_definst.GRent.ReturnRentals = New GCollectionGRental
                GGRentalGRentGlobal_definst.GRent.CashdeskCode.Value = GGlobal.UI.CashDesk.Code.Value
                GGRentalGRentGlobal_definst.GRent.CashdeskModelCode.Value = GGlobal.UI.CashDeskModel.Code.Value

                ' The current sale's price group and cashier are handed to the rental module as
                ' defaults. Payment is switched off until the rental screen changes it.
                GGRentalGRentGlobal_definst.GRent.defautlPriceGroup.Value = GGlobal.SOperation.PriceGroupCode.Value
                GGRentalGRentGlobal_definst.GRent.Cashier = GGlobal.UI.Cashier
                GGRentalGRentGlobal_definst.GRent.returnWithPayment.Value = False

                ' This Result only records whether a contactless support was found. It is replaced
                ' below whenever badge rentals come back, and otherwise it becomes the return
                ' value.
                Result = DefaultOnitContactLess()

                ' The screen gets the two price-group callbacks and FindTicketShortcutKey, so
                ' keyboard shortcuts on it can resolve ticket codes.
                GGRentalGRentGlobal_definst.GRent.ShowMainRental(frmSale.DefInstance, AddressOf GSaleManager.StandardReqPriceGroup, AddressOf GSaleManager.PriceGroupOfContractCustomer, AddressOf FindTicketShortcutKey)

                frmSale.DefInstance.Refresh()

				' Only the first badge rental decides the contract customer and price group of the
				' sale. The customer is read from the client currently held by GGC.
				If GGRentalGRentGlobal_definst.GRent.BadgeRentals.Count > 0 Then
					If GGlobal.SOperation.ContractCustomerCode.Value <> GGCLientGGCGlobal_definst.GGC.Client.ContractCustomer_Code.Value Then
						frmSale.DefInstance.UpdateContractCustomerCode(GGCLientGGCGlobal_definst.GGC.Client.ContractCustomer_Code.Value, True)
					End If
					
					' The collection is indexed from 1.
					RentalChoose = GGRentalGRentGlobal_definst.GRent.BadgeRentals.Item(1)
                    If GGlobal.SOperation.PriceGroupCode.Value <> RentalChoose.PackagePriceGroup.Value Then
                        frmSale.DefInstance.UpdatePriceGroupCode(RentalChoose.PackagePriceGroup.Value, True)
                    End If

                    ' EReturn and EReturnPI take the return path. Every other function, ESale
                    ' included, adds rental sale lines.
                    Select Case GGRentalGRentGlobal_definst.GRent.RFunction
                        Case ERentalFunction.EReturn, ERentalFunction.EReturnPI
                            Result = ReturnRental()
                        Case Else
                            Result = AddSaleRental()
                    End Select
					
                    ' Functions other than ESale reset the validity start to today. ESale sends
                    ' the existing date through its own DateFormatString and CDate.
                    If GGRentalGRentGlobal_definst.GRent.RFunction <> ERentalFunction.ESale Then
                        GGlobal.SOperation.StartValidityDate.Value = Today
                    Else
                        Dim frmDate As String
                        frmDate = GGlobal.SOperation.StartValidityDate.DateFormatString
                        GGlobal.SOperation.StartValidityDate.Value = CDate(frmDate)

                    End If

                End If

                ' Applies the current operation type again so the form refreshes after the rental
                ' work.
                frmSale.DefInstance.UpdateOperationType((GGlobal.SOperation.OperationType), True)
                IsShowMainRental = False
                GGRentalGRentGlobal_definst.GRent.BadgeRentals = Nothing
                ' If the last operation was EOPPrelevement, the client and location flag are
                ' cleared, the same way NewTransaction does it.
                If GSaleGSLGlobal_definst.GSL.FindLastOperation(LastOperation) = True Then
                    If LastOperation.OperationType = EOperation.EOPPrelevement Then
                        GGCLientGGCGlobal_definst.GGC.Client = Nothing
                        GGRentalGRentGlobal_definst.GRent.Location = False
                    End If
                End If
            End With

            ' These are cleared outside the With block so they exist only while the rental screen
            ' and its follow-up run.
            GGlobal.MGUISale.MoreInfoCodes = Nothing
            GGlobal.MGUISale.MoreInfoValues = Nothing
            GGlobal.MGUISale.MoreInfoStores = Nothing
        End If
		
		ShowMainRental = Result
		
	End Function
	
	''' <summary>
	''' Callback for the rental screen. It maps a key code and shift state to a tape entry and
	''' returns that entry's Allocation as the ticket code, but only when the entry is a ticket.
	''' Otherwise it returns False and leaves TicketCode unchanged.
	''' </summary>
	Private Function FindTicketShortcutKey(ByVal KeyCode As Short, ByVal Shift As Short, ByRef TicketCode As String) As Boolean
        Dim MyTape As GTape = Nothing

        If GGlobal.MTape.FindTape(KeyCode, Shift, MyTape) = False Then
            FindTicketShortcutKey = False
        Else
            If MyTape.Typ = GTape.ETape.ETTicket Then
                TicketCode = MyTape.Allocation
                FindTicketShortcutKey = True
            Else
                FindTicketShortcutKey = False
            End If
        End If
	End Function
	
	Public Function NewTransaction() As Boolean
        Dim Result As Boolean
		Result = False
        ' The client and location flag are cleared only after the sale form's first display.
        If IsRentalAllowed = True And frmSale.DefInstance.FirstTime = False Then
            GGCLientGGCGlobal_definst.GGC.Client = Nothing
            GGRentalGRentGlobal_definst.GRent.Location = False
            Result = True
        End If
		NewTransaction = Result
		
	End Function
	
	Public Function Restart(ByRef TransactionCode As Integer) As Boolean
        Dim Result As Boolean
        Dim ClientCode As New GBasic.GBString
        Dim SOperation As New GSale.GSOperation

        Result = False
        If IsRentalAllowed = True Then
            ' Only the first operation of the transaction is needed, so the search is closed
            ' straight away. Its client code is then loaded into a new GGC.Client.
            Result = GSaleGSLGlobal_definst.GSL.SCashState.FindFirstSOperationFromTransaction(TransactionCode, True, SOperation)
            GSaleGSLGlobal_definst.GSL.EndFindSOperationFromTransaction()
            If Result = True Then
                ClientCode.Value = SOperation.ClientCode.Value
                GGCLientGGCGlobal_definst.GGC.Client = New GGCLient.GClient()
                Result = GGCLientGGCGlobal_definst.GGC.FindClient(GGlobal.UI.CompanyCode, ClientCode, GGCLientGGCGlobal_definst.GGC.Client)
            End If
        End If
        Restart = Result
    End Function
	
	Public Function TapeEchap() As Boolean
        Dim Result As Boolean
		Result = False
        If IsRentalAllowed = True Then
            ' Returns True only when there was a client to clear.
            If GGCLientGGCGlobal_definst.GGC.Client Is Nothing = False Then
                GGCLientGGCGlobal_definst.GGC.Client = Nothing
                GGRentalGRentGlobal_definst.GRent.Location = False
                Result = True
            End If
        End If
        TapeEchap = Result
    End Function
	
	''' <summary>
	''' Called from Finalize, so the GTSKQuery object is released when this instance is collected.
	''' </summary>
	Private Sub Class_Terminate_Renamed()
		StopGTSKQuery()
	End Sub
	
	Public Sub New()
		MyBase.New()
	End Sub
	
	Protected Overrides Sub Finalize()
		Class_Terminate_Renamed()
		MyBase.Finalize()
	End Sub
	
	''' <summary>
	''' Runs up to three passes, one each for badge returns, exchange terminations and paid return
	''' settlements. Each rental in a pass gets its own Begin/EndTransaction, and EndTransaction
	''' receives that rental's final Result. A pass runs only if the previous one left Result True.
	''' The exchange archive that follows runs in every case.
	''' </summary>
	Private Function ReturnRental() As Boolean
		Dim Rental As GRental
        Dim PrintingFormat As Boolean
		Dim Result As Boolean
        Dim WithPayment As New GBasic.GBBoolean

        Result = True
		' WithPayment is always True. It is used only to render the True value for RealPayed and
		' Calculate in the archive query.
		WithPayment.Value = True
        If IsRentalAllowed = False Then
			ReturnRental = False
			Exit Function
		End If
		
		' Only EReturn encodes the card, and it does so without print format. EReturnPI skips
		' encoding and keeps Result True.
		If GGRentalGRentGlobal_definst.GRent.RFunction = ERentalFunction.EReturn Then
            PrintingFormat = False
			Result = SCodeRental(PrintingFormat)
		End If
		
		If Result = True Then
			' returnWithPayment is passed to ReturnArticle and read again afterwards. A
			' price-difference line is added only when it is True after the call.
			For	Each Rental In GGRentalGRentGlobal_definst.GRent.BadgeRentals
				If Rental.State = ERentState.ERSBadge Then
					BuildSerialNumberSki(Rental)
					Result = GGRentalGRentGlobal_definst.GRent.BeginTransaction()
                    Result = Rental.ReturnArticle(GGRentalGRentGlobal_definst.GRent.returnWithPayment, False)
                    If Result = True And GGRentalGRentGlobal_definst.GRent.returnWithPayment.Value = True Then
                        Result = addReturnOperations(Rental)
                    End If

                    GGRentalGRentGlobal_definst.GRent.EndTransaction(Result)
                End If
            Next Rental
		End If
		
		If Result = True Then
			' Exchange rentals are processed only when they are flagged Calculate.
			For	Each Rental In GGRentalGRentGlobal_definst.GRent.ExchangeRentals
				If Rental.Calculate.Value = True Then
					BuildSerialNumberSki(Rental)
					Result = GGRentalGRentGlobal_definst.GRent.BeginTransaction()
                    Result = Rental.TerminateExchange(GGRentalGRentGlobal_definst.GRent.returnWithPayment, False)
                    If Result = True And GGRentalGRentGlobal_definst.GRent.returnWithPayment.Value = True Then
                        Result = addReturnOperations(Rental)
                    End If

                    GGRentalGRentGlobal_definst.GRent.EndTransaction(Result)
                End If
            Next Rental
		End If
		
		If Result = True And GGRentalGRentGlobal_definst.GRent.returnWithPayment.Value = True Then
			For	Each Rental In GGRentalGRentGlobal_definst.GRent.ReturnRentals
				BuildSerialNumberSki(Rental)
				Result = GGRentalGRentGlobal_definst.GRent.BeginTransaction()
                Result = Rental.PaymentArticle(False)
                If Result = True Then
                    Result = addReturnOperations(Rental)
                End If

                GGRentalGRentGlobal_definst.GRent.EndTransaction(Result)
            Next Rental
		End If
        Dim ExchangeQuery As String
        Dim RentalSelect As String
        ' Keeps the outcome of the return passes so that a successful archive cannot hide an
        ' earlier failure. The function returns True only if both succeed.
        Dim PriorResult As Boolean = Result
        For Each Rental In GGRentalGRentGlobal_definst.GRent.ExchangeRentals
            ' Each field adds one condition built by its VBtoSQLEgal. The clause selects this
            ' rental's exchanged rows that are both RealPayed and Calculate.
            RentalSelect = " CompanyCode" & Rental.CompanyCode.VBtoSQLEgal()
            RentalSelect = RentalSelect & " AND ClientCode" & Rental.ClientCode.VBtoSQLEgal()
            RentalSelect = RentalSelect & " AND BadgeNumber" & Rental.BadgeNumber.VBtoSQLEgal()
            RentalSelect = RentalSelect & " AND ArticleCode" & Rental.articleCode.VBtoSQLEgal()

            RentalSelect = RentalSelect & " AND (OldExchangeCode IS NOT NULL OR NewExchangeCode IS NOT NULL)"
            RentalSelect = RentalSelect & " AND RealPayed=" & WithPayment.VBtoSQL(GGRentalGRentGlobal_definst.GRent.BaseType)
            RentalSelect = RentalSelect & " AND Calculate=" & WithPayment.VBtoSQL(GGRentalGRentGlobal_definst.GRent.BaseType)

            ' Rows are copied to RentalHisto with select *, so the two tables need matching
            ' columns. They are deleted from Rental only when the copy succeeded.
            ExchangeQuery = "INSERT INTO RentalHisto select * FROM Rental WHERE" & RentalSelect
            Result = GGRentalGRentGlobal_definst.GRent.ExecuteQuery(ExchangeQuery)
            If Result = True Then
                ExchangeQuery = "DELETE FROM Rental WHERE " & RentalSelect
                Result = GGRentalGRentGlobal_definst.GRent.ExecuteQuery(ExchangeQuery)
            End If
        Next Rental

        ReturnRental = Result And PriorResult
	End Function
	
	
	''' <summary>
	''' Loads the rental's price group, ticket and tax rate into the form and the shared operation.
	''' It then adds one ticket-sale line for the difference between real and estimated price.
	''' Example: real 30 and estimate 25 give Quantity 1 and price 5. Real 20 and estimate 25 give
	''' Quantity -1 and price 5. Equal prices add no line, and the FindTaxRate result is returned.
	''' </summary>
	Private Function addReturnOperations(ByRef Rental As GRental) As Boolean
        Dim diffPayment As New GBasic.GBDouble()
        Dim Result As Boolean

        GGlobal.SOperation.OperationType = EOperation.EOPSaleTicket
        GGlobal.SOperation.CompanyCode.Value = GGlobal.UI.CompanyCode.Value
        GGlobal.SOperation.TicketCompanyCode.Value = GGlobal.UI.CompanyCode.Value
        GGlobal.SOperation.StartValidityDate.Value = Rental.startDate.Value
        GGlobal.SOperation.TicketCode.Value = Rental.TicketCode.Value
        GGlobal.SOperation.TicketMinUnit = Rental.TicketMinunit.Value
        GGlobal.SOperation.PriceGroupCode.Value = Rental.PackagePriceGroup.Value
        ' Each lookup overwrites Result, so only the last call before the return decides it.
        Result = GDataGDGlobal_definst.GD.FindPriceGroup(GGlobal.UI.CompanyCode, GGlobal.SOperation.PriceGroupCode, frmSale.DefInstance.MyPriceGroup)
        Result = GDataGDGlobal_definst.GD.FindTicketWithoutKeyInPG(frmSale.DefInstance.MyPriceGroup.CompanyCode, frmSale.DefInstance.MyPriceGroup.Code, GGlobal.UI.CompanyCode, GGlobal.SOperation.TicketCode, GGlobal.SOperation.TicketMinUnit, frmSale.DefInstance.MyTicket)
        Result = GDataGDGlobal_definst.GD.FindTaxRate(GGlobal.UI.CompanyCode, frmSale.DefInstance.MyTicket.TaxCode, Now, GGlobal.SOperation.TaxRate)
        GGlobal.SOperation.TicketLabel.Value = frmSale.DefInstance.MyTicket.Label.Value
        GGlobal.SOperation.Usage = GGlobal.SOperation.TicketMinUnit
        If Rental.realPrice.Value <> Rental.EstimatePrice.Value Then
            diffPayment.Value = Rental.realPrice.Value - Rental.EstimatePrice.Value
            GGlobal.SOperation.Quantity = Math.Sign(diffPayment.Value)
            GGlobal.SOperation.TicketPrice.Value = Math.Abs(diffPayment.Value)
            GGlobal.SOperation.EndValidityDate.Value = Rental.RealEndDate.Value
            Result = frmSale.DefInstance.BasicAddSale(False, False, GDeclaration.EEditTicketMode.DefaultMode, GDeclaration.ELinkTicketMode.ELTMDefault, False, "", "", Nothing)
        End If
        addReturnOperations = Result
    End Function

    ''' <summary>
    ''' Puts the rental's badge number into the "CTNUM" value before that rental's transaction.
    ''' Errors are suppressed, so a missing collection or key, as happens when SCodeRental did not
    ''' run on EReturnPI, is ignored.
    ''' </summary>
    Private Sub BuildSerialNumberSki(ByRef Rental As GRental)

        On Error Resume Next
        GGlobal.MGUISale.MoreInfoValues.Item("CTNUM").Value = Rental.BadgeNumber.Value
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Encodes the card with print format, then saves each badge rental not yet on the badge in its
    ''' own transaction. EstimatePayed copies the payment flag. When payment is on, a sale line is
    ''' added with quantity 1 at the estimated price, valid from the start date to the estimated end
    ''' date.
    ''' </summary>
    Private Function AddSaleRental() As Boolean
        Dim Result As Boolean
        Dim PrintingFormat As Boolean

        Dim MyRental As GRental

        Result = True
        If IsRentalAllowed = False Then
            AddSaleRental = False
            Exit Function
        End If

        ' Result from SCodeRental controls whether any rental is saved. Inside the loop, each
        ' rental's outcome replaces it.
        PrintingFormat = True
        Result = SCodeRental(PrintingFormat)

        If Result = True Then
            For Each MyRental In GGRentalGRentGlobal_definst.GRent.BadgeRentals
                If MyRental.IsOnBadge = False Then
                    Result = GGRentalGRentGlobal_definst.GRent.BeginTransaction()
                    MyRental.EstimatePayed.Value = GGRentalGRentGlobal_definst.GRent.returnWithPayment.Value
                    Result = MyRental.AddNew(False)
                    If Result = True And GGRentalGRentGlobal_definst.GRent.returnWithPayment.Value = True Then
                        GGlobal.SOperation.CompanyCode.Value = GGlobal.UI.CompanyCode.Value
                        GGlobal.SOperation.TicketCompanyCode.Value = GGlobal.UI.CompanyCode.Value
                        GGlobal.SOperation.Quantity = 1
                        GGlobal.SOperation.StartValidityDate.Value = MyRental.startDate.Value
                        GGlobal.SOperation.EndValidityDate.Value = MyRental.EstimateEndDate.Value
                        GGlobal.SOperation.TicketCode.Value = MyRental.TicketCode.Value
                        GGlobal.SOperation.TicketMinUnit = MyRental.TicketMinunit.Value
                        GGlobal.SOperation.PriceGroupCode.Value = MyRental.PackagePriceGroup.Value
                        GGlobal.SOperation.TicketPrice.Value = MyRental.EstimatePrice.Value
                        GGlobal.SOperation.Usage = GGlobal.SOperation.TicketMinUnit
                        Result = GDataGDGlobal_definst.GD.FindPriceGroup(GGlobal.UI.CompanyCode, GGlobal.SOperation.PriceGroupCode, frmSale.DefInstance.MyPriceGroup)
                        Result = GDataGDGlobal_definst.GD.FindTicketWithoutKeyInPG(frmSale.DefInstance.MyPriceGroup.CompanyCode, frmSale.DefInstance.MyPriceGroup.Code, GGlobal.UI.CompanyCode, GGlobal.SOperation.TicketCode, GGlobal.SOperation.TicketMinUnit, frmSale.DefInstance.MyTicket)
                        Result = GDataGDGlobal_definst.GD.FindTaxRate(GGlobal.UI.CompanyCode, frmSale.DefInstance.MyTicket.TaxCode, Now, GGlobal.SOperation.TaxRate)
                        GGlobal.SOperation.TicketLabel.Value = frmSale.DefInstance.MyTicket.Label.Value
                        Result = frmSale.DefInstance.BasicAddSale(False, False, GDeclaration.EEditTicketMode.DefaultMode, GDeclaration.ELinkTicketMode.ELTMDefault, False, "", "", Nothing)
                    End If
                    GGRentalGRentGlobal_definst.GRent.EndTransaction(Result)
                End If
            Next MyRental
        End If
        AddSaleRental = Result
    End Function

    ''' <summary>
    ''' Hands the rental module the first card-info support of the current company whose source is
    ''' EPSOnitContactLess. Support is reset to Nothing on every non-match, so after the loop
    ''' Nothing means no match or an empty list, and the function returns False.
    ''' </summary>
    Private Function DefaultOnitContactLess() As Boolean
        Dim Support As GData.GPrintSupport = Nothing

        For Each Support In GData.GPrintSupport.GetSupports(SupportTypeEnum.EStoCardInfo)
            If (Support.Support.CompanyCode.Value = GGlobal.UI.CompanyCode.Value) And (Support.PrinterSource.Value = EPaperSource.EPSOnitContactLess) Then
                Exit For
            Else
                Support = Nothing
            End If
        Next

        If Support Is Nothing Then
            DefaultOnitContactLess = False
            Exit Function
        End If
        GGRentalGRentGlobal_definst.GRent.SetCodeDecodeParameter(Support)
        DefaultOnitContactLess = True
    End Function
    ''' <summary>
    ''' Returns False without encoding when printing is disabled, when OKAuFilDeLeau is False, or
    ''' when NoCare is set. On success it records the request's serial under "CTNUM" in all three
    ''' MoreInfo collections.
    ''' </summary>
    Private Function SCodeRental(ByRef WithPrintingFormat As Boolean) As Boolean
        Dim Rental As New GRequest
        Dim Message As New GUI.GMessageBox
        Dim Res As Boolean

        If Not GGlobal.UI.PrintEnabled Or Not frmSale.DefInstance.OKAuFilDeLeau Or GGlobal.UI.NoCare Then Return False

        ' With print format on ESale, the user chooses among all card-info supports. The first
        ' support of the company with a Pistonero CF or CT source is preselected, and that
        ' preselection may be Nothing. Cancelling yields Nothing and aborts the encoding.
        If WithPrintingFormat Then
            If GGRentalGRentGlobal_definst.GRent.RFunction = ERentalFunction.ESale Then

                ' attention n'est pas generique, que pour la seule onit contact less 
                Dim CurrentPrintSupport As GData.GPrintSupport = Nothing
                Dim PrintSupport As GData.GPrintSupport
                Dim Supports() As GData.GPrintSupport = GData.GPrintSupport.GetSupports(SupportTypeEnum.EStoCardInfo)
                For Each PrintSupport In Supports
                    If (PrintSupport.Support.CompanyCode.Value = GGlobal.UI.CompanyCode.Value) And ((PrintSupport.PrinterSource.Value = EPaperSource.EPSOnitPistoneroCF) _
                                                                                                        Or (PrintSupport.PrinterSource.Value = EPaperSource.EPSOnitPistoneroCT)) Then
                        CurrentPrintSupport = PrintSupport
                        Exit For
                    End If
                Next
                Dim PrintingSupport As GData.GPrintSupport = frmSupport.SelectSupport("", Supports, CurrentPrintSupport)

                If PrintingSupport Is Nothing Then
                    Return False
                Else
                    GGRentalGRentGlobal_definst.GRent.SetCodeDecodeParameter(PrintingSupport)
                End If
            End If

            ' Client info is refreshed for any print-format call, whatever the rental function.
            ' This reads the client held by GGC.
            GGCLientGGCGlobal_definst.GGC.UpdateClientInfoToEdit(GGCLientGGCGlobal_definst.GGC.Client.CompanyCode, GGCLientGGCGlobal_definst.GGC.Client.Code)
        End If

        Res = GGRentalGRentGlobal_definst.GRent.CodeRental(WithPrintingFormat, GGRentalGRentGlobal_definst.GRent.BadgeRentals, Rental)

        If Res Then
            GGlobal.MGUISale.MoreInfoCodes.Add("CTNUM", Nothing, Nothing, Nothing)
            GGlobal.MGUISale.MoreInfoValues.Add(Rental.SerialNumber, "CTNUM", Nothing, Nothing)
            GGlobal.MGUISale.MoreInfoStores.Add(True, "CTNUM", Nothing, Nothing)
        End If

        SCodeRental = Res
    End Function
	
	''' <summary>
	''' The object is created late-bound by ProgID. Under Resume Next, a failed creation also makes
	''' the Init call fail, so Result stays False and the reference is cleared.
	''' </summary>
	Private Function StartGTSKQuery() As Boolean
        Dim Result As Boolean

        On Error Resume Next
        GTSKQuery = CreateObject("GTSKQuery.GGTSKQuery")
        Result = GTSKQuery.Init
        If Result = False Then
            GTSKQuery = Nothing
        End If
        On Error GoTo 0

        StartGTSKQuery = Result
    End Function
    ''' <summary>
    ''' Errors while shutting the object down are ignored, because this runs from the finalizer.
    ''' </summary>
    Private Sub StopGTSKQuery()
        If GTSKQuery Is Nothing = False Then
            On Error Resume Next
            GTSKQuery.ExitTskQuery()
            GTSKQuery = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Walks every operation of the transaction, and the last non-empty ClientCode wins. For
    ''' example, codes "", "A", "", "B" give "B". Returns False when the transaction has no
    ''' operation or the client is not found. Otherwise it copies the address fields into SClient.
    ''' </summary>
    Public Function InitClient(ByRef TransactionCode As Integer, ByRef SClient As GSClient) As Boolean
        Dim SOperation As New GSOperation()
        Dim MySOperation As New GSOperation()
        Dim ClientCode As New GBasic.GBString
        Dim MyClient As New GGCLient.GClient
        Dim Result As Boolean
        Dim Finded As Boolean
        Dim MyGuaranteeCollection As New GCollectionGGuarantee
        Dim MyMyGuarantee As GGuarantee
		Dim PaymentType As New GData.GPaymentType
		
		If IsRentalAllowed = False Then
			InitClient = False
			Exit Function
		End If
		
        Result = GSaleGSLGlobal_definst.GSL.SCashState.FindFirstSOperationFromTransaction(TransactionCode, False, SOperation)
        Finded = Result
        Do While Finded = True
            If SOperation.ClientCode.Value <> "" Then
                ClientCode.Value = SOperation.ClientCode.Value
            End If
            Finded = GSaleGSLGlobal_definst.GSL.SCashState.FindNextSOperationFromTransaction(SOperation)
        Loop
        If Result = True Then
            Result = GGCLientGGCGlobal_definst.GGC.FindClient(GGlobal.UI.CompanyCode, ClientCode, MyClient)
            If Result = True Then
                SClient.ClientCode.Value = MyClient.Code.Value
                SClient.ClientType.Value = MyClient.ClientType.Value
                ' Name and surname are joined with one space and used for both ClientName and
                ' Name.
                SClient.ClientName.Value = MyClient.Name.Value & " " & MyClient.SurName.Value
                SClient.Name.Value = SClient.ClientName.Value
                SClient.Address1.Value = MyClient.Address1.Value
                SClient.Address2.Value = MyClient.Address2.Value
                SClient.Address3.Value = MyClient.Address3.Value
                SClient.PostCode.Value = MyClient.PostCode.Value
                SClient.Town.Value = MyClient.Town.Value
                Finded = GGRentalGRentGlobal_definst.GRent.FindGuaranteeWithClientCode(MyClient.CompanyCode, MyClient.Code, MyGuaranteeCollection)

                ' With guarantees, the comment becomes message 60, followed by the first
                ' guarantee's payment type label and its amount formatted in the main currency.
                ' Without guarantees, it becomes the client's own comment.
                If MyGuaranteeCollection.Count > 0 Then
                    MyMyGuarantee = MyGuaranteeCollection.Item(1)
                    SClient.Comment.Value = GGlobal.MMessage.FindMessage(60, ELabel.EGuarantee)
                    Finded = GDataGDGlobal_definst.GD.FindPaymentType(MyMyGuarantee.PaymentTypeCode, PaymentType)
                    SClient.Comment.Value = SClient.Comment.Value & " " & PaymentType.Label.Value & " " & GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(MyMyGuarantee.Amount.Value)
                Else
                    SClient.Comment.Value = MyClient.Comment.Value
                End If
            End If
        End If
        InitClient = Result
    End Function

		
	''' <summary>
	''' Returns False when rental is not allowed, otherwise delegates to SMClient.BasicGetClient.
	''' </summary>
	Public Function GetClient(ByRef SClient As GSClient) As Boolean
		Dim Result As Boolean
		If IsRentalAllowed = False Then
			GetClient = False
			Exit Function
		End If
		
		Result = GGlobal.SMClient.BasicGetClient(SClient)
		GetClient = Result
        
	End Function
End Class
