' Connects the sale screen to the client, badge and loyalty-card components. AllowClient and
' AllowLoyaltyCard set the permission flags that later methods check before acting, and loyalty
' pricing only works once InitLoyaltyCard has succeeded. The current client is held in GGC.Client.
' ShowClient, OpenClient, OpenByBadge and SelectClientWithLoyalty first clear it through
' TapeEchap, then set a new client and push its contract customer, loyalty card and price group
' into frmSale before refreshing the transaction. PreparePrintCard and AddCautions bracket each
' client dialog so that caution tickets collected during it become sale operations, while
' ShowCreateMultiCards runs a batch that creates clients, badges and tickets.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class GSMClient
	
	''' <summary>
	''' Set only by AllowClient from the GGC Init result; many public methods return early or do
	''' nothing while it is False.
	''' </summary>
	Public IsClientAllowed As Boolean
	''' <summary>
	''' Caches a successful InitLoyaltyCard so the card components are initialised once; nothing in
	''' this class sets it back to False.
	''' </summary>
	Public IsInitLoyaltyCard As Boolean
	Public IsFamilyAllowed As Boolean
	''' <summary>
	''' Set True by AllowLoyaltyCard and never reset here; gates the loyalty methods.
	''' </summary>
	Public IsLoyaltyCardAllowed As Boolean
	''' <summary>
	''' True between StartSaleWithLoyalty and DisableLoyalty; DisableLoyalty only undoes the form
	''' changes while it is True.
	''' </summary>
	Public SaleWithLoyalty As Boolean
	
	Private MoreInfos As New Collection 'list autorised more informations defined in GData
	
	''' <summary>
	''' Late-bound object created by StartGTSKQuery; it is Nothing when creation or its Init failed,
	''' and StopGTSKQuery relies on that.
	''' </summary>
	Private GTSKQuery As Object
	''' <summary>
	''' Copied from the sale parameters in GetSaleParameter and read by StartSaleWithLoyalty to
	''' disable the start validity date field.
	''' </summary>
	Private LockStartValidityDate As Boolean
	
	''' <summary>
	''' Connection state captured by AllowClient; GetServerManager needs it together with
	''' IsClientAllowed.
	''' </summary>
	Private initOK As Boolean
	
	''' <summary>
	''' Member values, counting from 0, are message indexes looked up with message group 72, so
	''' reordering or inserting members changes which text appears.
	''' </summary>
	Private Enum ELabel
		EErrClientTitle
		EErrBadgeBlocked
		EErrBadgeNoMoreValid
		EErrConnectionLostTitle
		EErrConnectionLost
		EInvalidContextClient
	End Enum
	
	''' <summary>
	''' Member values, counting from 0, are message indexes looked up with message group 73; their
	''' order must match that group.
	''' </summary>
	Private Enum ELLabel
		ENbMultiEdited
		ENbMultiNoEdited
		ENPAIMess
		ENPAITitle
		ETitleMulti
	End Enum
	
	''' <summary>Test if context client (if it was changed) is coherent with the last operation's Client.</summary>
	''' <param name="Client">Context client.</param>
	''' <remarks></remarks>
	Public Function IsContextClientOK(ByVal Client As GGCLient.GClient) As Boolean
		Dim SOperation As New GSale.GSOperation
		
		' Starts True, so when the last operation is an invoice any client, including none, is
		' accepted.
		IsContextClientOK = True
		Call GSaleGSLGlobal_definst.GSL.FindLastOperation(SOperation)
		If SOperation.OperationType <> GSale.GDeclaration.EOperation.EInvoice Then
			' A Nothing client counts as an empty code. With C1 on the last operation, a context
			' client C2 is rejected unless SConfig.Change is set, and a Nothing client matches
			' only an empty code.
			IsContextClientOK = (If(Client Is Nothing, "", Client.Code.Value) = SOperation.ClientCode.Value Or SConfig.Change)
		End If
		If IsContextClientOK = False Then
			' Records message 5 of group 72 at notice level, attributed to this class and method,
			' so callers can report it after a False result.
			Call GBasicGBGlobal_definst.GB.Error.Init(MMessage, 72, 5, GBasic.GDeclaration.EErrorLevel.ENotice, "GSMClient", "IsContextClientOK")
		End If
	End Function
	
	''' <summary>
	''' Handler attached in GetServerManager; reapplies the current operation type on the sale form
	''' when the server status changes. Exceptions are swallowed so they do not propagate to the
	''' raiser.
	''' </summary>
	Private Sub ServerStatusChanged()
		Try
			With frmSale.DefInstance
				.UpdateOperationType(SOperation.OperationType, True)
			End With
		Catch ex As Exception
		End Try
	End Sub
	
	''' <summary>
	''' Get the server manager if the user has the permission to use the client and if the client is initiated correctly
	''' </summary>
	Public Function GetServerManager() As GBasic.IServerManager
		' Needs both the permission and the connection state recorded by AllowClient, so a call
		' made before AllowClient returns Nothing.
		If (IsClientAllowed And initOK) Then
			AddHandler GGCLientGGCGlobal_definst.GGC.ServerStatusChanged, New GGCLient.GGGCLient.ServerStatusChangedEventHandler(AddressOf Me.ServerStatusChanged)
			GetServerManager = GGCLientGGCGlobal_definst.GGC
		Else
			GetServerManager = Nothing
		End If
	End Function
	
	''' <summary>
	''' Checks the cashier's client management right, initialises GGC and records whether it is
	''' connected. Order matters: the company configuration is found before the authorised extra
	''' information is loaded and the info list copied, and those steps run only when initialisation
	''' succeeded and the connection is up. Returns IsClientAllowed; when the right is missing, that
	''' field keeps its previous value and the result is False.
	''' </summary>
	Public Function AllowClient() As Boolean
		With UI.Cashier
			If Not .Allow("SCRMClientManagement") Then
				
				AllowClient = False
				
			Else
				
				With GGCLientGGCGlobal_definst.GGC
					IsClientAllowed = .Init(UI.SQuery, "GUISale")
					initOK = .IsConnected
					
					' The query object is started only when initialisation succeeded and UI.SQuery
					' is set.
					If (IsClientAllowed And UI.SQuery) Then Call StartGTSKQuery()
					
					'gct updates the ci list only when the client is initiated
					'and launched
					If IsClientAllowed And .IsConnected Then
						
						.CConfig.Find(UI.CompanyCode)
						InitMoreInfoAutorised(UI.CompanyCode)
						.CopyInfolist(UI.CompanyCode)
						.ClearEmptyFamilies(UI.CompanyCode)
						
					End If
					
					' Family management requires both client access and its own cashier right.
					IsFamilyAllowed = (IsClientAllowed And UI.Cashier.Allow("SCRMFamilyManagement"))
					
					AllowClient = IsClientAllowed
					
				End With
				
			End If
			
		End With
		
	End Function
	
	''' <summary>
	''' Grants loyalty cards only when client access is allowed and the company found for the
	''' current company code has either the keycard or the barcode loyalty right. Otherwise it
	''' returns False and leaves IsLoyaltyCardAllowed unchanged.
	''' </summary>
	Public Function AllowLoyaltyCard() As Boolean
		Dim Company As New GData.GCompany
		
		If IsClientAllowed Then
			If GDataGDGlobal_definst.GD.FindCompany(UI.CompanyCode, Company) Then
				If Company.Allow("SEPLoyaltyCardG7Keycard") Or Company.Allow("SEPLoyaltyCardG7Barcode") Then
					IsLoyaltyCardAllowed = True
					AllowLoyaltyCard = True
				End If
			End If
		End If
	End Function
	
	''' <summary>
	''' Initialises the card components as a chain in which each later Init runs only if the
	''' previous one returned True. The final value is the loyalty card module's Init, which runs
	''' after Allow for the current company. Once this has returned True, later calls skip every
	''' step and return True.
	''' </summary>
	Public Function InitLoyaltyCard() As Boolean
		
		If IsInitLoyaltyCard = False Then
			IsInitLoyaltyCard = GCardGCGlobal_definst.GC.Init()
			If IsInitLoyaltyCard Then
				Call GCardGCGlobal_definst.GC.InitAfterConnect(UI.Cashier)
				Call GGCardSystemGCSGlobal_definst.GGCS.InitAfterConnect(UI.Cashier)
				IsInitLoyaltyCard = GWGCardGWGCDGlobal_definst.GWGCD.Init()
				Call GWGCardGWGCDGlobal_definst.GWGCD.InitAfterConnect(UI.Cashier)
				Call GWGCardSystemGWGCSGlobal_definst.GWGCS.InitAfterConnect(UI.Cashier)
			End If
			If IsInitLoyaltyCard Then
				IsInitLoyaltyCard = GWGCardSystemGWGCSGlobal_definst.GWGCS.Init
			End If
			If IsInitLoyaltyCard Then
				Call GCardGCGlobal_definst.GC.Allow(UI.CompanyCode)
				IsInitLoyaltyCard = GCardGCGlobal_definst.GC.MLoyaltyCard.Init
			End If
		End If
		
		InitLoyaltyCard = IsInitLoyaltyCard
		
	End Function
	
	''' <summary>Give the ability to change the CI.</summary>
	''' <param name="SOperation">SOperation to use.</param>
	''' <param name="NewClientCompanyCode">New CI.</param>
	''' <param name="NewClientCode">New ClientCode.</param>
	''' <returns>True if the user can change the CI.</returns>
	''' <remarks>If you want to change the client associated to an invoice, it is necessary to fill NewClientCompanyCode and NewClientCode.</remarks>
	Public Function EnabledClient(ByVal SOperation As GSale.GSOperation, Optional ByVal NewClientCompanyCode As String = Nothing, Optional ByVal NewClientCode As String = Nothing) As Boolean
		Dim LastSOperation As New GSale.GSOperation
		Dim bEnabledClient As Boolean
		
		bEnabledClient = False
		If (IsClientAllowed And GGCLientGGCGlobal_definst.GGC.IsConnected) Then
			' Refused while SMMagCard reports a card in progress.
			If Not SMMagCard.IsCardInProgress() Then
				' Without a last operation no change is allowed.
				If (GSaleGSLGlobal_definst.GSL.FindLastOperation(LastSOperation)) Then
					' Reselecting the client already on the last operation is permitted even
					' outside an invoice, provided both the code and the company code match. An
					' empty NewClientCode never takes this branch.
					If (NewClientCode <> "") And (NewClientCode = LastSOperation.ClientCode.Value) And (NewClientCompanyCode = LastSOperation.ClientCompanyCode.Value) Then
						bEnabledClient = True
					ElseIf ((LastSOperation.OperationType = GSale.GDeclaration.EOperation.EInvoice) Or (SConfig.Change)) Then
						bEnabledClient = True
					End If
				End If
			End If
		End If
		
		EnabledClient = bEnabledClient
	End Function
	
	''' <summary>
	''' Computes the cashier's rights, opens the client window and, in sale mode, applies the chosen
	''' client to the sale. Family use (UseOfFamily = 1) also needs the family update right for both
	''' update and create. The result is True only in sale mode, when a last operation exists and
	''' the connection is still up after the window closes; in every other mode it is False even
	''' though the window was shown.
	''' </summary>
	Public Function ShowClient(ByRef frm As Object, ByRef CompanyCode As GBasic.GBString, ByRef Mode As GGCLient.GDeclaration.ECallMode, Optional ByRef Display As Boolean = True, Optional ByVal UseOfFamily As Short = 0) As Boolean
		Dim LastSOperation As New GSale.GSOperation
		Dim AllowUpdate As Boolean
		Dim AllowCreate As Boolean
		Dim AllowUpdateLoyalty As Boolean
		Dim AllowBlockCard As Boolean
		Dim AllowDeleteCard As Boolean
		Dim AllowCloneCard As Boolean
		Dim bShowClient As Boolean = False
		
		AllowUpdate = UI.Cashier.Allow("SCRMCMUpdate") And SConfig.AllowUpdateClient
		AllowCreate = UI.Cashier.Allow("SCRMCMUpdate") And SConfig.AllowCreateClient
		If UseOfFamily = 1 Then
			AllowUpdate = AllowUpdate And UI.Cashier.Allow("SCRMFMUpdate")
			AllowCreate = AllowCreate And UI.Cashier.Allow("SCRMFMUpdate")
		End If
		AllowUpdateLoyalty = UI.Cashier.Allow("SCRMCMUpdateLoyalty") And SConfig.AllowUpdateClient
		AllowBlockCard = UI.Cashier.Allow("SCRMCMBlockCard")
		AllowDeleteCard = UI.Cashier.Allow("SCRMCMDeleteCard")
		AllowCloneCard = UI.Cashier.Allow("SCRMCMCloneCard")
		
		' Rental access alone is enough to show the window, even without client access.
		If IsClientAllowed Or SMRental.IsRentalAllowed Then
			If Mode = GGCLient.GDeclaration.ECallMode.ECMSale Then
				bShowClient = GSaleGSLGlobal_definst.GSL.FindLastOperation(LastSOperation)
			End If
			' Clearing the current client and snapshotting the ticket counter must happen before
			' the window opens, because AddCautions later compares against that snapshot.
			If Mode = GGCLient.GDeclaration.ECallMode.ECMSale Then
				Call TapeEchap()
				Call PreparePrintCard()
			End If
			GWGClientGWGCGlobal_definst.GWGC.ShowClient(Nothing, CompanyCode, AllowUpdate, AllowUpdateLoyalty, AllowBlockCard, AllowDeleteCard, AllowCloneCard, AllowCreate, UI.CashDeskModel.Code, Mode, LastSOperation, "", Display, UseOfFamily, Nothing)
			' The connection is checked after the window closes; if it was lost, the error is
			' shown and the client is not applied.
			If Not GGCLientGGCGlobal_definst.GGC.IsConnected Then
				Call DisplayErrConnectionLost()
				bShowClient = False
			ElseIf Mode = GGCLient.GDeclaration.ECallMode.ECMSale Then
				With GGCLientGGCGlobal_definst.GGC
					If .Client IsNot Nothing Then
						' The client's contract customer is pushed to the form only when it is not
						' empty and differs from the operation's; the combo is locked whenever the
						' client has one.
						If SOperation.ContractCustomerCode.Value <> .Client.ContractCustomer_Code.Value And .Client.ContractCustomer_Code.Value <> "" Then
							frmSale.DefInstance.UpdateContractCustomerCode(.Client.ContractCustomer_Code.Value, True)
						End If
						frmSale.DefInstance.LockComboContractCustomer(.Client.ContractCustomer_Code.Value <> "")
						Call ShowLoyaltyCard(SOperation)
					End If
				End With
				' Caution tickets collected while the window was open become operations before the
				' transaction display and operation type are refreshed.
				Call AddCautions()
				frmSale.DefInstance.UpdateSOperationTransaction(True)
				frmSale.DefInstance.UpdateOperationType((SOperation.OperationType), True)
				Call NPAIMessage()
			End If
		End If
		
		ShowClient = bShowClient
	End Function
	
	Public Sub DisplayErrConnectionLost()
		MsgBox(MMessage.FindMessage(72, ELabel.EErrConnectionLost), MsgBoxStyle.Critical, MMessage.FindMessage(72, ELabel.EErrConnectionLostTitle))
	End Sub
	
	''' <summary>
	''' Drops the current client: unlocks the contract customer combo, undoes any loyalty state for
	''' its badge and sets GGC.Client to Nothing. Returns True only if client access is allowed and
	''' there was a client to drop.
	''' </summary>
	Public Function TapeEchap() As Boolean
		Dim bTapeEchap As Boolean = False
		
		If IsClientAllowed AndAlso GGCLientGGCGlobal_definst.GGC.Client IsNot Nothing Then
			frmSale.DefInstance.LockComboContractCustomer(False)
			' Must run before Client is cleared, because TapeEchapLoyalty reads
			' Client.CurrentBadgeHisto. This is its only caller, and the check above guarantees
			' Client is set.
			Call TapeEchapLoyalty()
			GGCLientGGCGlobal_definst.GGC.Client = Nothing
			bTapeEchap = True
		End If
		
		TapeEchap = bTapeEchap
	End Function
	
	''' <summary>
	''' Clears the current family in GGC when one is set.
	''' </summary>
	Public Sub RAZFamily()
		If GGCLientGGCGlobal_definst.GGC.Family IsNot Nothing Then
			GGCLientGGCGlobal_definst.GGC.Family = Nothing
		End If
	End Sub
	
	''' <summary>
	''' Undoes loyalty for the current badge and restores the contract customer. After an invoice,
	''' the form's contract customer list and code are cleared; otherwise the code reverts to
	''' SOperation's. Returns False when loyalty is not allowed, no badge is attached or no last
	''' operation is found.
	''' </summary>
	Private Function TapeEchapLoyalty() As Boolean
		Dim LastSOperation As New GSale.GSOperation
		Dim bTapeEchapLoyalty As Boolean
		
		bTapeEchapLoyalty = False
		If IsLoyaltyCardAllowed AndAlso GGCLientGGCGlobal_definst.GGC.Client.CurrentBadgeHisto IsNot Nothing Then
			Call DisableLoyalty()
			GGCLientGGCGlobal_definst.GGC.Client.CurrentBadgeHisto = Nothing
			bTapeEchapLoyalty = GSaleGSLGlobal_definst.GSL.FindLastOperation(LastSOperation)
			If bTapeEchapLoyalty And LastSOperation.OperationType = GSale.GDeclaration.EOperation.EInvoice Then
				frmSale.DefInstance.ContractCustomerCodes = Nothing
				frmSale.DefInstance.UpdateContractCustomerCode("", True)
			Else
				frmSale.DefInstance.UpdateContractCustomerCode(SOperation.ContractCustomerCode.Value, True)
			End If
		End If
		
		TapeEchapLoyalty = bTapeEchapLoyalty
	End Function
	
	''' <summary>
	''' Drops the current client for a new transaction unless frmSale.DefInstance.FirstTime is True.
	''' Loyalty is disabled in every case, and the result tells whether the client was dropped.
	''' </summary>
	Public Function NewTransaction() As Boolean
		Dim bNewTransaction As Boolean = False
		
		If IsClientAllowed And Not frmSale.DefInstance.FirstTime Then
			GGCLientGGCGlobal_definst.GGC.Client = Nothing
			bNewTransaction = True
		End If
		Call DisableLoyalty()
		
		NewTransaction = bNewTransaction
	End Function
	
	''' <summary>
	''' Rebuilds the current client from the first operation of the given transaction. Loyalty is
	''' disabled whatever the outcome. The result is the FindClient result, or False when client
	''' access is off or the transaction has no operation.
	''' </summary>
	Public Function Restart(ByRef TransactionCode As Integer) As Boolean
		Dim FirstSOperation As New GSale.GSOperation
		Dim ClientCode As New GBasic.GBString
		Dim bRestart As Boolean = False
		
		If IsClientAllowed Then
			bRestart = GSaleGSLGlobal_definst.GSL.SCashState.FindFirstSOperationFromTransaction(TransactionCode, True, FirstSOperation)
			' The transaction search is closed right after the first hit, before FindClient runs.
			GSaleGSLGlobal_definst.GSL.EndFindSOperationFromTransaction()
			If bRestart Then
				ClientCode.Value = FirstSOperation.ClientCode.Value
				GGCLientGGCGlobal_definst.GGC.Client = New GGCLient.GClient
				bRestart = GGCLientGGCGlobal_definst.GGC.FindClient(UI.CompanyCode, ClientCode, GGCLientGGCGlobal_definst.GGC.Client)
			End If
		End If
		Call DisableLoyalty()
		
		Restart = bRestart
	End Function
	
	''' <summary>
	''' Creates the late-bound query object and runs its Init. Errors are suppressed: a failed
	''' CreateObject leaves GTSKQuery Nothing, the Init call then fails too and the function returns
	''' False. Any False result leaves the field Nothing.
	''' </summary>
	Private Function StartGTSKQuery() As Boolean
		On Error Resume Next
		GTSKQuery = CreateObject("GTSKQuery.GGTSKQuery")
		StartGTSKQuery = GTSKQuery.Init
		If Not StartGTSKQuery Then
			GTSKQuery = Nothing
		End If
		On Error GoTo 0
	End Function
	
	''' <summary>
	''' Exits the query object, ignoring errors, and releases it; does nothing when it was never
	''' started.
	''' </summary>
	Private Sub StopGTSKQuery()
		If GTSKQuery IsNot Nothing Then
			On Error Resume Next
			Call GTSKQuery.ExitTskQuery()
			GTSKQuery = Nothing
		End If
	End Sub
	
	Private Sub Class_Terminate_Renamed()
		Call StopGTSKQuery()
	End Sub
	
	''' <summary>
	''' Runs on the .NET finalizer thread at a time chosen by the garbage collector, so the query
	''' object is only stopped whenever this instance is collected.
	''' </summary>
	Protected Overrides Sub Finalize()
		Class_Terminate_Renamed()
		MyBase.Finalize()
	End Sub
	
	''' <summary>
	''' Fills SClient from the client named on the transaction's operations. Every operation is
	''' walked and the last non-empty client code wins, so codes "", C7, "" give C7; if all are
	''' empty, FindClient is asked for an empty code. Returns False when client access is off, the
	''' transaction has no operation or the client is not found.
	''' </summary>
	Public Function InitClient(ByRef TransactionCode As Integer, ByRef SClient As GSClient) As Boolean
		Dim TmpSOperation As New GSale.GSOperation
		Dim Client As New GGCLient.GClient
		Dim ClientCode As New GBasic.GBString
		Dim bFound As Boolean
		Dim bNext As Boolean
		
		If Not IsClientAllowed Then
			InitClient = False
		Else
			bFound = GSaleGSLGlobal_definst.GSL.SCashState.FindFirstSOperationFromTransaction(TransactionCode, False, TmpSOperation)
			bNext = bFound
			Do While bNext
				If TmpSOperation.ClientCode.Value <> "" Then
					ClientCode.Value = TmpSOperation.ClientCode.Value
				End If
				bNext = GSaleGSLGlobal_definst.GSL.SCashState.FindNextSOperationFromTransaction(TmpSOperation)
			Loop
			If bFound Then
				bFound = GGCLientGGCGlobal_definst.GGC.FindClient(UI.CompanyCode, ClientCode, Client)
				If bFound Then
					With SClient
						.ClientCode.Value = Client.Code.Value
						.ClientType.Value = Client.ClientType.Value
						' Name and ClientName both receive the name and surname joined by one
						' space, so an empty surname leaves a trailing space.
						.ClientName.Value = Client.Name.Value & " " & Client.SurName.Value
						.Name.Value = .ClientName.Value
						.Address1.Value = Client.Address1.Value
						.Address2.Value = Client.Address2.Value
						.Address3.Value = Client.Address3.Value
						.PostCode.Value = Client.PostCode.Value
						.Town.Value = Client.Town.Value
						.Comment.Value = Client.Comment.Value
					End With
				End If
			End If
			InitClient = bFound
		End If
	End Function
	
	''' <summary>
	''' Same as BasicGetClient, but returns False while client access is off.
	''' </summary>
	Public Function GetClient(ByRef SClient As GSClient) As Boolean
		If Not IsClientAllowed Then
			GetClient = False
		Else
			GetClient = BasicGetClient(SClient)
		End If
	End Function
	
	''' <summary>
	''' Copies the current GGC client into SClient without checking client access. The card number
	''' is "#" followed by the badge number, and only when the attached badge passes IsCardValid;
	''' otherwise it is empty. Returns False when there is no current client.
	''' </summary>
	Public Function BasicGetClient(ByRef SClient As GSClient) As Boolean
		With GGCLientGGCGlobal_definst.GGC
			If .Client Is Nothing Then
				BasicGetClient = False
			Else
				SClient.CompanyCode.Value = .Client.CompanyCode.Value
				SClient.ClientCode.Value = .Client.Code.Value
				SClient.Name.Value = .Client.Name.Value & " " & .Client.SurName.Value
				SClient.CardNumber.Value = ""
				If .Client.CurrentBadgeHisto IsNot Nothing Then
					If IsCardValid(.Client.CurrentBadgeHisto) Then
						SClient.CardNumber.Value = "#" & .Client.CurrentBadgeHisto.NumBadge.Value
					End If
				End If
				BasicGetClient = True
			End If
		End With
	End Function
	
	''' <summary>
	''' Reports a card as blocked when its Valid flag is False, and as no longer valid when its end
	''' date is set and earlier than today. A null end date never expires, and an end date equal to
	''' today is still valid. Example: Valid True with yesterday as end date gives Blocked False,
	''' NoLongerValid True and a False result. Both out parameters are always overwritten.
	''' </summary>
	Private Function IsCardValid(ByVal BadgeHisto As GGCLient.GBadgeHisto, Optional ByRef Blocked As Boolean = False, Optional ByRef NoLongerValid As Boolean = False) As Boolean
		Blocked = Not BadgeHisto.Valid.Value
		NoLongerValid = Not (BadgeHisto.EndValidityDate.DateIsNull() Or BadgeHisto.EndValidityDate.Value >= Today)
		IsCardValid = Not (Blocked Or NoLongerValid)
	End Function
	
	''' <summary>
	''' Opens the client form for a known client, after looking it up and displaying any lookup
	''' error. The form opens only if the client fits the last operation: same contract customer, an
	''' invoice as last operation, or no contract customer of its own. Otherwise only the
	''' transaction display is refreshed.
	''' </summary>
	Public Sub OpenClient(ByVal ClientCompanyCode As GBasic.GBString, ByVal ClientCode As GBasic.GBString)
		Dim Client As New GGCLient.GClient
		Dim LastSOperation As New GSale.GSOperation
		
		If Not GGCLientGGCGlobal_definst.GGC.FindClient(ClientCompanyCode, ClientCode, Client) Then
			GUI.GErrorMessage.Display(GGCLientGGCGlobal_definst.GGC.Error, True)
			Exit Sub
		End If
		
		Call GSaleGSLGlobal_definst.GSL.FindLastOperation(LastSOperation)
		If Client.ContractCustomer_Code.Value = LastSOperation.ContractCustomerCode.Value Or LastSOperation.OperationType = GSale.GDeclaration.EOperation.EInvoice Or Client.ContractCustomer_Code.Value = "" Then
			Call TapeEchap()
			Call PreparePrintCard()
			' Update and loyalty update also need SConfig.AllowUpdateClient, while block, delete
			' and clone depend only on cashier rights.
			GWGClientGWGCGlobal_definst.GWGC.ShowFormClient(ClientCompanyCode, UI.Cashier.Allow("SCRMCMUpdate") And SConfig.AllowUpdateClient, UI.Cashier.Allow("SCRMCMUpdateLoyalty") And SConfig.AllowUpdateClient, UI.Cashier.Allow("SCRMCMBlockCard"), UI.Cashier.Allow("SCRMCMDeleteCard"), UI.Cashier.Allow("SCRMCMCloneCard"), Client.Code, "")
			frmSale.DefInstance.Refresh()
			With GGCLientGGCGlobal_definst.GGC
				' If GGC.Client is still Nothing after the form closes, execution falls through to
				' the plain refresh below; the Exit Sub prevents a second refresh when a client
				' was applied.
				If .Client IsNot Nothing Then
					If SOperation.ContractCustomerCode.Value <> .Client.ContractCustomer_Code.Value And .Client.ContractCustomer_Code.Value <> "" Then
						frmSale.DefInstance.UpdateContractCustomerCode(.Client.ContractCustomer_Code.Value, True)
					End If
					frmSale.DefInstance.LockComboContractCustomer(.Client.ContractCustomer_Code.Value <> "")
					Call ShowLoyaltyCard(SOperation)
					Call AddCautions()
					frmSale.DefInstance.UpdateSOperationTransaction(True)
					frmSale.DefInstance.UpdateOperationType((SOperation.OperationType), True)
					Exit Sub
				End If
			End With
		End If
		
		frmSale.DefInstance.UpdateSOperationTransaction(True)
	End Sub
	
	''' <summary>
	''' Selects the client by reading a badge, and only after an invoice or with SConfig.Change,
	''' once a card system is chosen. A contactless system reads the serial number through a device
	''' request; any other system takes it from the allocation window. The badge history is then
	''' looked up and checked, and its client is either shown (Display True) or made current
	''' directly. Returns True only when a current client exists at the end; the wait cursor is
	''' restored on every path after it was set.
	''' </summary>
	Public Function OpenByBadge(ByRef CompanyCode As GBasic.GBString, ByRef Display As Boolean) As Boolean
		Dim Request As New GDevice.GRequest
		Dim InfoList As Collection = Nothing
		Dim SerialNumber As New GBasic.GBString
		Dim Client As New GGCLient.GClient
		Dim LastSOperation As New GSale.GSOperation
		Dim CardSystem As GGCardSystem.GCardSystem = Nothing
		Dim CardSystemNumber As New GBasic.GBInteger
		Dim AllCardSystem As New GBasic.GBBoolean
		Dim BadgeHisto As New GGCLient.GBadgeHisto
		Dim ClientCode As New GBasic.GBString
		Dim NewBadgeHisto As Boolean
		Dim Blocked As Boolean
		Dim NoLongerValid As Boolean
		Dim CardValid As Boolean
		Dim bContinue As Boolean
		
		OpenByBadge = False
		If IsClientAllowed Then
			Call GSaleGSLGlobal_definst.GSL.FindLastOperation(LastSOperation)
			If LastSOperation.OperationType = GSale.GDeclaration.EOperation.EInvoice Or SConfig.Change Then
				' The chooser gets CardSystemNumber 2 and AllCardSystem False. The default is the
				' configured card system code read with Val (for example "3" gives 3), or ECSTNone
				' when that configuration is empty.
				CardSystemNumber.Value = 2
				AllCardSystem.Value = False
				If GWGCardSystemGWGCSGlobal_definst.GWGCS.ChooseCardSystem(Nothing, CardSystemNumber, AllCardSystem, CardSystem, IIf(GGCLientGGCGlobal_definst.GGC.CConfig.CardSystemCode.Value <> "", Val(GGCLientGGCGlobal_definst.GGC.CConfig.CardSystemCode.Value), GDevice.GDeclaration.ECardSupportType.ECSTNone)) Then
					frmSale.DefInstance.Cursor = Cursors.WaitCursor
					' Clears the current client before reading, so an abandoned read leaves no
					' client selected.
					Call TapeEchap()
					bContinue = True
					
					If CardSystem.Code = GGCardSystem.GDeclaration.ECardSystem.ECSContactless Then
						MGUISale.WaitUntilRequestsInProcess(False, 0)
						MGUISale.ReActivateTimer()
						' Without a default external contactless support the read is abandoned.
						If MGUISale.DefaultExternalContactlessSupport Is Nothing Then
							bContinue = False
						Else
							With Request
								.CashDeskCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode.Value
								.UserCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.UserCode.Value
								.Code.Value = "OpenByBadge"
								.CompanyCode.Value = CompanyCode.Value
								.Quantity = 1
								.LocalPrinterCode = MGUISale.DefaultExternalContactlessSupport.Printer.LocalPrinterCode
								.DistantPrinterCode = MGUISale.DefaultExternalContactlessSupport.Printer.DistantPrinterCode
								.TicketCode.Value = ""
								.RequestType = GDevice.GDeclaration.ERequestType.ERTReadSerialNumber
								.PaperSource = MGUISale.DefaultExternalContactlessSupport.PrinterSource.Value
								.IsSpecimen = False
								.StartValidityDate.Value = Now
								.StopValidityDate.Value = Now
								.SerialNumber.Value = ""
								' The status is set to cancelled for the log text and
								' DeleteInProcess, then to waiting before AddNew queues the
								' request.
								.Status = GDevice.GDeclaration.ERequestStatus.ERSCancelled
								.LogMessage = "GUISale.OpenByBadge (1) : " & .NumberOfPrinted & "/" & .Quantity & " (" & .Status & " - " & .StatusText & ")"
								.DeleteInProcess(False)
								.Status = GDevice.GDeclaration.ERequestStatus.ERSWaiting
								If Not .AddNew() Then
									bContinue = False
								ElseIf Not .WaitUntilBeginningTreatingRequest(10) Then
									.DeleteWait()
									GDeviceGDevGlobal_definst.GDev.StopPausePrint((.LocalPrinterCode))
									bContinue = False
								ElseIf Not .WaitingStatus(MGUISale.DefaultExternalContactlessSupport.Support.Label.Value, MGUISale.DefaultExternalContactlessSupport.Printer.PrinterName, MGUISale.DefaultExternalContactlessSupport.Printer.LocalPrinterCode) OrElse .SerialNumber.Value = "" Then
									bContinue = False
								Else
									SerialNumber.Value = .SerialNumber.Value
								End If
							End With
						End If
					Else
						' For other card systems the allocation window in select mode fills
						' SerialNumber; an empty value stops the process.
						GWGCardSystemGWGCSGlobal_definst.GWGCS.ShowAllocateCard(frmSale.DefInstance, GGCardSystem.GDeclaration.ECardSystem.ECSKeycard, InfoList, GWGCardSystem.GDeclaration.EWindowMode.EWMSelect, SerialNumber)
						frmSale.DefInstance.Refresh()
						If SerialNumber.Value = "" Then
							bContinue = False
						End If
					End If
					
					If bContinue Then
						' Without personalisation data on the request, the badge is looked up by
						' serial number alone; with it, by client and serial number.
						If Request.PersoClient Is Nothing Then
							bContinue = GGCLientGGCGlobal_definst.GGC.FindBadgeHistoFromSerialNumber(CompanyCode, SerialNumber, False, BadgeHisto)
						Else
							ClientCode.Value = Request.PersoClient.ClientCode
							If Not GGCLientGGCGlobal_definst.GGC.FindBadgeHistoFromClientAndSerialNumber(CompanyCode, SerialNumber, ClientCode, False, BadgeHisto) Then
								' When the badge is unknown and the form would be displayed, the
								' process stops. Without display, a new badge history is built in
								' memory from the personalisation data: marked valid, created now,
								' with no delivery date and the serial number as badge number.
								If Display Then
									bContinue = False
								Else
									NewBadgeHisto = True
									With BadgeHisto
										.CompanyCode.Value = UI.CompanyCode.Value
										.Client_Code.Value = ClientCode.Value
										.CardSystemCode = CardSystem.Code
										.CardType = Request.PersoClient.CardType
										.ContractCode.Value = Request.PersoClient.ContractCode
										.EndValidityDate.Value = Request.PersoClient.EndValidityDate
										.Valid.Value = True
										.CreationDate.Value = Now
										.DeliveryDate.SetDateNull()
										.NumBadge.Value = SerialNumber.Value
									End With
								End If
							End If
						End If
					End If
					
					If bContinue Then
						CardValid = IsCardValid(BadgeHisto, Blocked, NoLongerValid)
						' Blocked is tested before expiry, so a card that is both blocked and
						' expired only shows the blocked message. Messages appear only if
						' WarnIfNotValid is set, and NVCClientSelection decides whether an invalid
						' card may still select its client.
						If Blocked Then
							If GGCLientGGCGlobal_definst.GGC.CConfig.WarnIfNotValid.Value Then
								MsgBox(MMessage.FindMessage(72, ELabel.EErrBadgeBlocked), MsgBoxStyle.Exclamation, MMessage.FindMessage(72, ELabel.EErrClientTitle))
							End If
							bContinue = GGCLientGGCGlobal_definst.GGC.CConfig.NVCClientSelection.Value
						ElseIf NoLongerValid Then
							If GGCLientGGCGlobal_definst.GGC.CConfig.WarnIfNotValid.Value Then
								MsgBox(MMessage.FindMessage(72, ELabel.EErrBadgeNoMoreValid) & "   (" & BadgeHisto.EndValidityDate.DateFormatString() & ")", MsgBoxStyle.Exclamation, MMessage.FindMessage(72, ELabel.EErrClientTitle))
							End If
							bContinue = GGCLientGGCGlobal_definst.GGC.CConfig.NVCClientSelection.Value
						End If
					End If
					
					If bContinue Then
						' A new badge history gets a minimal client instead of a lookup: code and
						' company from the badge, empty name, valid, NPAI False.
						If NewBadgeHisto Then
							With Client
								.Code.Value = BadgeHisto.Client_Code.Value
								.CompanyCode.Value = BadgeHisto.CompanyCode.Value
								.Name.Value = ""
								.NPAI.Value = False
								.Valid.Value = True
							End With
						ElseIf Not GGCLientGGCGlobal_definst.GGC.FindClient(CompanyCode, BadgeHisto.Client_Code, Client) Then
							GUI.GErrorMessage.Display(GGCLientGGCGlobal_definst.GGC.Error, True)
							bContinue = False
						End If
					End If
					
					If bContinue Then
						' Same compatibility rule as OpenClient: matching contract customer, last
						' operation an invoice, or a client without contract customer.
						If Client.ContractCustomer_Code.Value = LastSOperation.ContractCustomerCode.Value Or LastSOperation.OperationType = GSale.GDeclaration.EOperation.EInvoice Or Client.ContractCustomer_Code.Value = "" Then
							If Display Then
								Call PreparePrintCard()
								GWGClientGWGCGlobal_definst.GWGC.ShowFormClient(CompanyCode, UI.Cashier.Allow("SCRMCMUpdate") And SConfig.AllowUpdateClient, UI.Cashier.Allow("SCRMCMUpdateLoyalty") And SConfig.AllowUpdateClient, UI.Cashier.Allow("SCRMCMBlockCard"), UI.Cashier.Allow("SCRMCMDeleteCard"), UI.Cashier.Allow("SCRMCMCloneCard"), Client.Code, BadgeHisto.NumBadge.Value)
								frmSale.DefInstance.Refresh()
							Else
								' Without display the client becomes current directly. The badge
								' is attached only when it passed IsCardValid, so for an accepted
								' invalid card ShowLoyaltyCard later does nothing.
								GGCLientGGCGlobal_definst.GGC.Client = Client
								If CardValid Then
									GGCLientGGCGlobal_definst.GGC.Client.CurrentBadgeHisto = BadgeHisto
								End If
							End If
							With GGCLientGGCGlobal_definst.GGC
								If .Client IsNot Nothing Then
									If SOperation.ContractCustomerCode.Value <> .Client.ContractCustomer_Code.Value And .Client.ContractCustomer_Code.Value <> "" Then
										frmSale.DefInstance.UpdateContractCustomerCode(.Client.ContractCustomer_Code.Value, True)
									End If
									frmSale.DefInstance.LockComboContractCustomer(.Client.ContractCustomer_Code.Value <> "")
									Call ShowLoyaltyCard(SOperation)
									' AddCautions runs only on the Display path, the one where
									' PreparePrintCard was called.
									If Display Then
										Call AddCautions()
									End If
									frmSale.DefInstance.UpdateSOperationTransaction(True)
									frmSale.DefInstance.UpdateOperationType((SOperation.OperationType), True)
									Call NPAIMessage()
									frmSale.DefInstance.Cursor = Cursors.Default
									OpenByBadge = True
									Exit Function
								End If
							End With
						End If
					End If
					
					frmSale.DefInstance.Cursor = Cursors.Default
					frmSale.DefInstance.UpdateSOperationTransaction(True)
				End If
			End If
		End If
	End Function
	
	''' <summary>
	''' Loads every authorised extra-information entry for the company into MoreInfos, keyed by
	''' code; Collection.Add raises an error for a key already present. Returns False without
	''' loading when client access is off or the connection is down; otherwise it returns whether
	''' MoreInfos holds any entry afterwards.
	''' </summary>
	Private Function InitMoreInfoAutorised(ByVal CompanyCode As GBasic.GBString) As Boolean
		Dim MoreInfoAutorised As New GGCLient.GMoreInfoAutorised
		Dim bFound As Boolean = True
		
		If Not IsClientAllowed Or Not GGCLientGGCGlobal_definst.GGC.IsConnected Then
			InitMoreInfoAutorised = False
		Else
			bFound = GGCLientGGCGlobal_definst.GGC.FindFirstMoreInfoAutorised(CompanyCode, MoreInfoAutorised)
			Do While bFound
				MoreInfos.Add(MoreInfoAutorised, MoreInfoAutorised.Code.Value)
				bFound = GGCLientGGCGlobal_definst.GGC.FindNextMoreInfoAutorised(MoreInfoAutorised)
			Loop
			If MoreInfos.Count = 0 Then
				bFound = False
			Else
				bFound = True
			End If
			InitMoreInfoAutorised = bFound
		End If
	End Function
	
	''' <summary>
	''' Returns True when the code is present in MoreInfos and False when it is absent; while
	''' MoreInfos is empty it is always False.
	''' </summary>
	Public Function MoreInfoNotAutorised(ByRef MoreInfoCode As GBasic.GBString) As Boolean
		Dim bNotAutorised As Boolean = True
		
		bNotAutorised = GBasicGBGlobal_definst.GB.ExistColItem(MoreInfos, (MoreInfoCode.Value))
		If MoreInfos.Count = 0 Then
			bNotAutorised = False
		End If
		
		MoreInfoNotAutorised = bNotAutorised
	End Function
	
	''' <summary>
	''' Delegates to GGC for the current company code, passing InfoClient by reference to
	''' FindInfoClientCorrespondToMI.
	''' </summary>
	Public Function MICorrespondTo(ByRef MoreInfoCode As GBasic.GBString, ByRef InfoClient As GGCLient.GDeclaration.EInfoClient) As Boolean
		MICorrespondTo = GGCLientGGCGlobal_definst.GGC.FindInfoClientCorrespondToMI(UI.CompanyCode, MoreInfoCode, InfoClient)
	End Function
	
	Public Function GetInfoClient(ByVal MoreInfoCode As GBasic.GBString) As String
		Return GGCLientGGCGlobal_definst.GGC.SaveInfoClient(UI.CompanyCode, MoreInfoCode)
	End Function
	
	''' <summary>
	''' Applies loyalty pricing for the current badge. When the loyalty module's ShowLoyaltyCard
	''' returns True and fills PrivilegedPriceGroup, the sale parameters are fetched, the client's
	''' contract customer is added to the form's list and the loyalty sale starts with that price
	''' group. Does nothing without loyalty permission, a current client or an attached badge.
	''' </summary>
	Public Sub ShowLoyaltyCard(ByRef SOperation As GSale.GSOperation)
		Dim PrivilegedPriceGroup As New GBasic.GBString
		
		With GGCLientGGCGlobal_definst.GGC
			If Not IsLoyaltyCardAllowed Or .Client Is Nothing Then Exit Sub
			If .Client.CurrentBadgeHisto IsNot Nothing Then
				If GCardGCGlobal_definst.GC.MLoyaltyCard.ShowLoyaltyCard(.Client.CurrentBadgeHisto, PrivilegedPriceGroup) Then
					Call GetSaleParameter(SOperation)
					If .Client.ContractCustomer_Code.Value <> "" Then
						' The form's ContractCustomerCodes is cast to a string collection, so it
						' must hold one at this point.
						CType(frmSale.DefInstance.ContractCustomerCodes, GBasic.GGenericCollection(Of String)).Add(.Client.ContractCustomer_Code.Value)
					End If
					Call StartSaleWithLoyalty(PrivilegedPriceGroup.Value)
				End If
			End If
		End With
	End Sub
	
	''' <summary>
	''' Copies into a sale parameter the client's birth date, the operation's start date, and the
	''' form's selection lists and customer type. It passes that parameter, with the loyalty
	''' module's management model and card, to GetSaleParameter, then reads back whether the sale
	''' uses the loyalty card and whether the start validity date is locked. LimitationInit(True)
	''' runs first; DisableLoyalty later calls LimitationInit(False).
	''' </summary>
	Private Sub GetSaleParameter(ByRef SOperation As GSale.GSOperation)
		Dim SaleParameter As New GBCard.GSaleParameterCard
		
		frmSale.DefInstance.LimitationInit(True)
		SaleParameter.BirthDate = GGCLientGGCGlobal_definst.GGC.Client.BirthDate
		SaleParameter.StartValidityDate = SOperation.StartValidityDate
		SaleParameter.ContractCustomerCodes = frmSale.DefInstance.ContractCustomerCodes
		SaleParameter.PriceGroupCodes = frmSale.DefInstance.PriceGroupCodes
		SaleParameter.TicketCodes = frmSale.DefInstance.TicketCodes
		SaleParameter.TicketUsages = frmSale.DefInstance.TicketUsages
		SaleParameter.CustomerTypeCode = frmSale.DefInstance.CustomerTypeCode
		GCardGCGlobal_definst.GC.GetSaleParameter(GCardGCGlobal_definst.GC.MLoyaltyCard.ManagementModel, GCardGCGlobal_definst.GC.MLoyaltyCard.Card, SaleParameter)
		With SaleParameter
			frmSale.DefInstance.bSaleWithLoyaltyCard = .bSaleWithLoyaltyCard
			LockStartValidityDate = .LockStartValidityDate
		End With
	End Sub
	
	''' <summary>
	''' Marks the sale as a loyalty sale. When the form offers price groups, it reapplies the
	''' operation's contract customer and selects the privileged price group, falling back to the
	''' first listed one: with groups A and B and privileged group C, A is selected. The start date
	''' field is disabled when LockStartValidityDate is set.
	''' </summary>
	Private Sub StartSaleWithLoyalty(ByVal PrivilegedPriceGroup As String)
		If IsLoyaltyCardAllowed Then
			SaleWithLoyalty = True
			If CType(frmSale.DefInstance.PriceGroupCodes, GBasic.GGenericCollection(Of String)).Count <> 0 Then
				frmSale.DefInstance.UpdateContractCustomerCode(SOperation.ContractCustomerCode.Value, True)
				If frmSale.DefInstance.PriceGroupCodes IsNot Nothing Then
					If Not CType(frmSale.DefInstance.PriceGroupCodes, GBasic.GGenericCollection(Of String)).ExistItem(PrivilegedPriceGroup) Then
						PrivilegedPriceGroup = CType(frmSale.DefInstance.PriceGroupCodes, GBasic.GGenericCollection(Of String))(1)
					End If
					frmSale.DefInstance.UpdatePriceGroupCode(PrivilegedPriceGroup, True)
					frmSale.DefInstance.mskStartValidityDate.Enabled = Not LockStartValidityDate
					frmSale.DefInstance.SetFocusOperationType()
				End If
			End If
		End If
	End Sub
	
	''' <summary>
	''' Ends a loyalty sale after one operation when the configuration allows one operation per
	''' client. The client is dropped, loyalty disabled, the contract customer restored and focus
	''' returned to the operation type.
	''' </summary>
	Public Sub StopSaleWithLoyalty()
		If IsClientAllowed And SaleWithLoyalty AndAlso SConfig.NumOperationByClient = GDeclaration.ENumberOperationByClient.ENOBCOneOperation Then
			GGCLientGGCGlobal_definst.GGC.Client = Nothing
			Call DisableLoyalty()
			frmSale.DefInstance.UpdateContractCustomerCode(SOperation.ContractCustomerCode.Value, True)
			frmSale.DefInstance.UpdateSOperationTransaction(True)
			frmSale.DefInstance.SetFocusOperationType()
		End If
	End Sub
	
	''' <summary>
	''' Stores the current badge number as LCARD extra information on the operation. Returns False,
	''' the default, when loyalty permission, client or badge is missing.
	''' </summary>
	Public Function AddMoreInfoLoyaltyCard(ByRef SOperation As GSale.GSOperation, ByRef GCommit As Boolean) As Boolean
		If IsLoyaltyCardAllowed And GGCLientGGCGlobal_definst.GGC.Client IsNot Nothing AndAlso GGCLientGGCGlobal_definst.GGC.Client.CurrentBadgeHisto IsNot Nothing Then
			AddMoreInfoLoyaltyCard = BasicAddMoreInfo(SOperation, GGCLientGGCGlobal_definst.GGC.Client.CurrentBadgeHisto.NumBadge.Value, GCommit)
		End If
	End Function
	
	''' <summary>
	''' Adds one stored LCARD record per unit of quantity, numbered from 1: quantity 3 gives
	''' NumOrder 1, 2 and 3 with the same info. The result is that of the last AddNewSSaleMoreInfo
	''' call. An empty Info adds nothing and returns True; a Quantity below 1 adds nothing and
	''' returns False.
	''' </summary>
	Public Function BasicAddMoreInfo(ByVal SOperation As GSale.GSOperation, ByVal Info As String, ByVal GCommit As Boolean) As Boolean
		Dim SaleMoreInfo As New GSale.GSSaleMoreInfo
		Dim i As Short
		
		If Info = "" Then
			BasicAddMoreInfo = True
		Else
			With SaleMoreInfo
				.CompanyCode.Value = SOperation.TicketCompanyCode.Value
				.Code.Value = "LCARD"
				.Info.Value = Info
				.Quantity = 1
				.Store.Value = True
			End With
			For i = 1 To SOperation.Quantity
				SaleMoreInfo.NumOrder = i
				BasicAddMoreInfo = SOperation.AddNewSSaleMoreInfo(SaleMoreInfo, GCommit)
			Next
		End If
	End Function
	
	''' <summary>
	''' When loyalty is allowed, copies the last operation's client codes into the by-reference
	''' parameters. Returns False and leaves them unchanged otherwise, or when there is no last
	''' operation.
	''' </summary>
	Public Function AffectationPayment(ByRef ClientCompanyCode As GBasic.GBString, ByRef ClientCode As GBasic.GBString) As Boolean
		Dim LastSOperation As New GSale.GSOperation
		Dim bFound As Boolean = False
		
		If IsLoyaltyCardAllowed Then
			bFound = GSaleGSLGlobal_definst.GSL.FindLastOperation(LastSOperation)
			If bFound Then
				ClientCompanyCode.Value = LastSOperation.ClientCompanyCode.Value
				ClientCode.Value = LastSOperation.ClientCode.Value
			End If
		End If
		
		AffectationPayment = bFound
	End Function
	
	''' <summary>
	''' Acts only when loyalty is allowed and a loyalty sale is active: clears the flag, re-enables
	''' the start validity date and calls LimitationInit(False), undoing what StartSaleWithLoyalty
	''' and GetSaleParameter set.
	''' </summary>
	Private Sub DisableLoyalty()
		If IsLoyaltyCardAllowed And SaleWithLoyalty Then
			SaleWithLoyalty = False
			frmSale.DefInstance.mskStartValidityDate.Enabled = True
			frmSale.DefInstance.LimitationInit(False)
		End If
	End Sub
	
	''' <summary>
	''' Warns with group 73 messages when the current client has its NPAI flag set.
	''' </summary>
	Private Sub NPAIMessage()
		If GGCLientGGCGlobal_definst.GGC.Client IsNot Nothing AndAlso GGCLientGGCGlobal_definst.GGC.Client.NPAI.Value Then
			MsgBox(MMessage.FindMessage(73, ELLabel.ENPAIMess), MsgBoxStyle.Exclamation, MMessage.FindMessage(73, ELLabel.ENPAITitle))
		End If
	End Sub
	
	''' <summary>
	''' Makes the given client and badge current without checking permissions or card validity, then
	''' applies its contract customer and loyalty like the other selection paths. Client must not be
	''' Nothing, since its badge is assigned directly.
	''' </summary>
	Public Sub SelectClientWithLoyalty(ByRef Client As GGCLient.GClient, ByRef BadgeHisto As GGCLient.GBadgeHisto)
		Call TapeEchap()
		With GGCLientGGCGlobal_definst.GGC
			.Client = Client
			.Client.CurrentBadgeHisto = BadgeHisto
			If SOperation.ContractCustomerCode.Value <> .Client.ContractCustomer_Code.Value And .Client.ContractCustomer_Code.Value <> "" Then
				frmSale.DefInstance.UpdateContractCustomerCode(.Client.ContractCustomer_Code.Value, True)
			End If
		End With
		Call ShowLoyaltyCard(SOperation)
		frmSale.DefInstance.UpdateSOperationTransaction(True)
		frmSale.DefInstance.UpdateOperationType((SOperation.OperationType), True)
		Call NPAIMessage()
	End Sub
	
	''' <summary>
	''' Builds a SQL condition on PriceGroup_Loyalty from SMClient.SaleWithLoyalty, converted by
	''' VBtoSQL for the database type. Returns an empty string when client access is off.
	''' </summary>
	Public Function AddReqSaleWithLoyalty() As String
		Dim SaleWithLoyaltyValue As New GBasic.GBBoolean
		
		AddReqSaleWithLoyalty = ""
		If IsClientAllowed Then
			SaleWithLoyaltyValue.Value = SMClient.SaleWithLoyalty
			AddReqSaleWithLoyalty = "PriceGroup_Loyalty=" & SaleWithLoyaltyValue.VBtoSQL(GDataGDGlobal_definst.GD.BaseType)
		End If
	End Function
	
	''' <summary>
	''' Must run before a client dialog: clears pending cautions and records the current ticket
	''' number, so AddCautions can detect a change made meanwhile.
	''' </summary>
	Private Sub PreparePrintCard()
		GGCLientGGCGlobal_definst.GGC.collCautions = Nothing
		GGCLientGGCGlobal_definst.GGC.NumTicketControl = SCashDesk.NumTicket
	End Sub
	
	''' <summary>
	''' Writes a changed ticket counter back to SCashDesk, then adds one operation per collected
	''' caution ticket and clears the collection so the same cautions are not added twice.
	''' </summary>
	Private Function AddCautions() As Boolean
		Dim TicketCode As GBasic.GBString
		
		If GGCLientGGCGlobal_definst.GGC.NumTicketControl <> SCashDesk.NumTicket Then
			SCashDesk.NumTicket = GGCLientGGCGlobal_definst.GGC.NumTicketControl
			SCashDesk.Update(True)
		End If
		
		If GGCLientGGCGlobal_definst.GGC.collCautions IsNot Nothing Then
			For Each TicketCode In GGCLientGGCGlobal_definst.GGC.collCautions
				Call AddCautionOperation(SOperation, TicketCode)
			Next
			GGCLientGGCGlobal_definst.GGC.collCautions = Nothing
		End If
	End Function
	
	''' <summary>
	''' Adds a sale operation for one caution ticket, right after SOperation. The ticket code string
	''' is split into code and usage, then the ticket, default price group and dated price are
	''' looked up; any failed lookup returns False without touching the transaction. Adding the
	''' operation, clearing the badge's unpaid flag and storing the badge number all happen inside
	''' one sale transaction.
	''' </summary>
	Private Function AddCautionOperation(ByRef SOperation As GSale.GSOperation, ByVal TicketCode As GBasic.GBString) As Boolean
		Dim bOK As Boolean
		Dim NewSOperation As New GSale.GSOperation
		Dim PriceGroup As New GData.GPriceGroup
		Dim Ticket As New GData.GTicket
		Dim Code As New GBasic.GBString
		Dim Usage As Short
		Dim Price As New GBasic.GBDouble
		Dim TicketCodeUsage As New GBasic.GTicketCodeUsage("", TicketCode.Value)
		
		Code.Value = TicketCodeUsage.Code
		Usage = TicketCodeUsage.Usage
		TicketCodeUsage = Nothing
		
		If Not GDataGDGlobal_definst.GD.FindTicketWithoutKey(SOperation.CompanyCode, Code, Usage, Ticket) Then
			AddCautionOperation = False
		ElseIf Not GDataGDGlobal_definst.GD.FindDefaultPriceGroup(SOperation.CompanyCode, PriceGroup) Then
			AddCautionOperation = False
		ElseIf Not PriceGroup.FindPriceWithDate(Ticket, Usage, GDataGDGlobal_definst.GD.MainCurrency.Code, SOperation.StartValidityDate, Price, True) Then
			AddCautionOperation = False
		Else
			' The BeginTransaction result gates the later steps through bOK.
			bOK = GSaleGSLGlobal_definst.GSL.BeginTransaction()
			With NewSOperation
				' The new operation takes the next internal reference, and on success the caller's
				' SOperation advances too. With InternalRef 7, the caution gets 8, SOperation
				' becomes 8 and a second caution gets 9.
				.InternalRef = SOperation.InternalRef + 1
				.TransactionCode = SOperation.TransactionCode
				.OperationType = GSale.GDeclaration.EOperation.ESale
				.TicketCompanyCode.Value = SOperation.CompanyCode.Value
				.TicketCode.Value = Code.Value
				.Usage = Usage
				.TicketMinUnit = Ticket.MinUnit
				.TicketLabel.Value = Ticket.Label.Value
				.ContractCustomerCode.Value = SOperation.ContractCustomerCode.Value
				.Voucher.Value = SOperation.Voucher.Value
				.PriceGroupCode.Value = PriceGroup.Code.Value
				.CurrencyCode.Value = SOperation.CurrencyCode.Value
				.StartValidityDate.Value = SOperation.StartValidityDate.Value
				.Label.Value = .StartValidityDate.DateFormatString() & vbCrLf & Ticket.Label.Value
				.Quantity = 1
				.TicketPrice.Value = Price.Value
				' One unit at the found price, with the main-currency amount copied into the
				' currency fields.
				.Amount.Value = Price.Value
				.CurrencyTicketPrice.Value = .Amount.Value
				.CurrencyAmount.Value = .Amount.Value
				.Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(.Amount.Value)
				If GGCLientGGCGlobal_definst.GGC.Client IsNot Nothing Then
					.ClientCode.Value = GGCLientGGCGlobal_definst.GGC.Client.Code.Value
					.ClientCompanyCode.Value = GGCLientGGCGlobal_definst.GGC.Client.CompanyCode.Value
				End If
			End With
			' The tax rate is looked up for the current date, not the start validity date.
			Call GDataGDGlobal_definst.GD.FindTaxRate(Ticket.CompanyCode, Ticket.TaxCode, New GBasic.GBDate(Now), NewSOperation.TaxRate)
			bOK = bOK AndAlso MGUISale.AddNewUpdateSOperation(NewSOperation, GDeclaration.EAddNewUpdateSOperation.EAddNewMode, False)
			If bOK And GGCLientGGCGlobal_definst.GGC.Client IsNot Nothing AndAlso GGCLientGGCGlobal_definst.GGC.Client.CurrentBadgeHisto IsNot Nothing Then
				If GGCLientGGCGlobal_definst.GGC.Client.CurrentBadgeHisto.UnpaidCard.Value Then
					GGCLientGGCGlobal_definst.GGC.Client.CurrentBadgeHisto.UnpaidCard.Value = False
					GGCLientGGCGlobal_definst.GGC.Client.CurrentBadgeHisto.Update(False)
				End If
				bOK = BasicAddMoreInfo(NewSOperation, GGCLientGGCGlobal_definst.GGC.Client.CurrentBadgeHisto.NumBadge.Value, False)
			End If
			' EndTransaction receives the outcome. If it fails itself, the step counts as failed
			' and the sale error is displayed.
			If Not GSaleGSLGlobal_definst.GSL.EndTransaction(bOK) Then
				bOK = False
			End If
			If bOK Then
				frmSale.DefInstance.UpdateSOperationTransaction(True)
				SOperation.InternalRef = SOperation.InternalRef + 1
			Else
				GUI.GErrorMessage.Display(GSaleGSLGlobal_definst.GSL.Error, True)
			End If
			AddCautionOperation = bOK
		End If
	End Function
	
	''' <summary>
	''' Opens the multi-card window only in sale mode, with client access, and when
	''' frmSale.DefInstance.OKAuFilDeLeau() returns True; the company, the ticket quantity warning
	''' and the cash desk model are passed by key. Only the OK action starts the batch, and the
	''' shared error is displayed only when the batch reports failure.
	''' </summary>
	Public Sub ShowCreateMultiCards()
		Dim InList As New Collection
		Dim OutList As Collection = Nothing
		Dim bOK As Boolean = True
		
		If IsClientAllowed And UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale And frmSale.DefInstance.OKAuFilDeLeau() Then
			InList.Add(UI.CompanyCode, "CompanyCode")
			InList.Add(SConfig.TicketQuantity, "WarningQuantity")
			InList.Add(UI.CashDeskModel, "CashDeskModel")
			GWGClientGWGCGlobal_definst.GWGC.ShowCreateMultiCards(InList, OutList)
			If OutList("Action").Value = "cmdOK_Click" Then
				bOK = MultiEditTicket(OutList)
			End If
		End If
		
		If Not bOK Then
			GUI.GErrorMessage.Display(GBasicGBGlobal_definst.GB.Error, False)
		End If
	End Sub
	
	''' <summary>
	''' Creates TicketQuantity clients, each with a badge and optionally a printed ticket. The card
	''' system, management model, printing format, support and privileged price group are resolved
	''' first; any failure there returns False before anything is created. The loop stops early on a
	''' save failure, or without error as soon as the last operation was not fully printed. NbEdited
	''' counts completed cards and drives the summary message.
	''' </summary>
	Private Function MultiEditTicket(ByRef OutList As Collection) As Boolean
		Dim OperationRef As Double
		Dim bOK As Boolean
		Dim bFound As Boolean
		Dim PersoClient As GDevice.GPersoClient = Nothing
		Dim CardSystem As New GGCardSystem.GCardSystem
		Dim PriceGroup As New GData.GPriceGroup
		Dim Support As New GData.GSupport
		Dim LastSOperation As New GSale.GSOperation
		Dim LinkSOperation As New GSale.GSOperation
		Dim SaleMoreInfo As New GSale.GSSaleMoreInfo
		Dim PrintingFormat As New GData.GPrintingFormat
		Dim Position As Integer
		Dim InfoCreateCard As String = ""
		Dim RTicketCode As New GDevice.GRTicketCode
		Dim ManagementModel As GBCard.GLoyaltyManagementModel = Nothing
		Dim BadgeHisto As GGCLient.GBadgeHisto
		Dim IsLast As New GBasic.GBBoolean
		Dim TicketQuantity As Integer
		Dim NbEdited As Integer
		Dim i As Integer
		
		bOK = True
		TicketQuantity = OutList("TicketQuantity").Value
		BadgeHisto = OutList("BadgeHisto")
		
		If bOK Then
			bOK = GGCardSystemGCSGlobal_definst.GGCS.GetCardSystemComponent((BadgeHisto.CardSystemCode), CardSystem)
		End If
		If bOK Then
			bOK = GCardGCGlobal_definst.GC.FindManagementModel(GGCLientGGCGlobal_definst.GGC.CompanyCode.Value, BadgeHisto.CardType, BadgeHisto.ContractCode.Value, ManagementModel)
		End If
		If bOK Then
			bOK = GDataGDGlobal_definst.GD.FindPrintingFormat(GGCLientGGCGlobal_definst.GGC.CompanyCode, CardSystem.PrintingFormatCode, PrintingFormat)
		End If
		If bOK Then
			bOK = GDataGDGlobal_definst.GD.FindSupport(GGCLientGGCGlobal_definst.GGC.CompanyCode, CardSystem.ViewSupportCode, Support)
		End If
		If bOK Then
			bOK = GDataGDGlobal_definst.GD.FindPriceGroup(GGCLientGGCGlobal_definst.GGC.CompanyCode, New GBasic.GBString(ManagementModel.GetPrivilegedPriceGroup()), PriceGroup)
		End If
		
		If bOK Then
			Call TapeEchap()
			With GGCLientGGCGlobal_definst.GGC
				' One GClient object serves every card and only its code changes between
				' iterations; the same BadgeHisto is reused with its client code and number reset
				' each time.
				.Client = New GGCLient.GClient
				.Client.CurrentBadgeHisto = BadgeHisto
				.Client.CompanyCode.Value = UI.CompanyCode.Value
				.Client.Name.Value = OutList("ClientName").Value
				
				For i = 1 To TicketQuantity
					' A client code is the two-digit cash desk code followed by the next counter
					' value in seven digits: cash desk 5 with LastClientCode 41 gives 05 then
					' 0000042. The counter advances only after AddNew succeeds.
					.Client.Code.Value = VB6.Format(.CashDeskCode.Value, "0#") & VB6.Format(.LastClientCode + 1, "000000#")
					BadgeHisto.Client_Code.Value = .Client.Code.Value
					BadgeHisto.NumBadge.Value = ""
					bOK = .Client.AddNew(True)
					If Not bOK Then Exit For
					.LastClientCode = .LastClientCode + 1
					
					' Personalisation data for writing the client id is built only when the card
					' system asks for it.
					If CardSystem.WriteClientId.Value Then
						PersoClient = New GDevice.GPersoClient
						With PersoClient
							.CardType = BadgeHisto.CardType
							.ClientCode = BadgeHisto.Client_Code.Value
							.ContractCode = BadgeHisto.ContractCode.Value
							.EndValidityDate = BadgeHisto.EndValidityDate.Value
						End With
					End If
					
					' When the management model supplies card creation info, it becomes an extra
					' ticket code at price 0, valid from now to the badge's end date.
					If ManagementModel IsNot Nothing AndAlso ManagementModel.GetInfoCreateCard(InfoCreateCard) AndAlso InfoCreateCard <> "" Then
						RTicketCode.TicketCode = InfoCreateCard
						RTicketCode.StartValidity = Now
						RTicketCode.EndValidity = BadgeHisto.EndValidityDate.Value
						RTicketCode.Price = 0
					End If
					
					If OutList("TicketCode").Value <> "" Then
						' The reference the next operation will receive is captured before it is
						' added, so EditTickets prints that operation; IsLast marks the final card
						' of the batch.
						OperationRef = SOperation.InternalRef + 1
						bOK = MultiAddTicketOperation(OutList("TicketCode"), PriceGroup, Support.Code.Value)
						If Not bOK Then Exit For
						IsLast.Value = (i = TicketQuantity)
						frmSale.DefInstance.EditTickets(OperationRef, GDeclaration.EEditTicketMode.DefaultMode, "", PersoClient, RTicketCode, PrintingFormat, BadgeHisto, IsLast, Nothing)
						MGUISale.WaitUntilRequestsInProcess(True, 0)
						MGUISale.ReActivateTimer()
					End If
					
					bFound = GSaleGSLGlobal_definst.GSL.FindLastOperation(LastSOperation)
					' If the last operation was not printed for its whole quantity, the batch
					' stops with bOK True, so no error is displayed and only the count message
					' warns.
					If LastSOperation.RealNumberOfPrinted <> Math.Abs(LastSOperation.Quantity) Then
						bOK = True
						Exit For
					End If
					NbEdited = NbEdited + 1
					
					SaleMoreInfo.Code.Value = "CTNUM"
					bFound = LastSOperation.FindFirstSSaleMoreInfo(SaleMoreInfo, False, SaleMoreInfo.Code, 0)
					If bFound Then
						' The badge number is the CTNUM info text after its last underscore:
						' "X_12345" gives 12345.
						Position = SaleMoreInfo.Info.LastPosition("_", CompareMethod.Text)
						BadgeHisto.NumBadge.Value = Mid(SaleMoreInfo.Info.Value, Position + 1)
						GSaleGSLGlobal_definst.GSL.EndFindSSaleMoreInfo()
					End If
					
					bOK = BadgeHisto.AddNew(True)
					If Not bOK Then Exit For
					
					' The badge number is stored as LCARD info on the ticket operation and on each
					' operation linked to it.
					If bOK And .Client IsNot Nothing AndAlso .Client.CurrentBadgeHisto IsNot Nothing Then
						bFound = BasicAddMoreInfo(LastSOperation, .Client.CurrentBadgeHisto.NumBadge.Value, True)
						bFound = LastSOperation.FindFirstSOperationLinkTicket(LinkSOperation, True)
						Do While bFound
							BasicAddMoreInfo(LinkSOperation, .Client.CurrentBadgeHisto.NumBadge.Value, True)
							bFound = LastSOperation.FindNextSOperationLinkTicket(LinkSOperation)
						Loop
					End If
				Next
			End With
			
			' Shows edited and not-edited counts, for example 3/5 and 2/5, whenever fewer cards
			' than requested were completed.
			If NbEdited < TicketQuantity Then
				MsgBox(MMessage.FindMessage(73, ELLabel.ENbMultiEdited) & " :" & CStr(NbEdited) & "/" & CStr(TicketQuantity) & vbCrLf & MMessage.FindMessage(73, ELLabel.ENbMultiNoEdited) & " :" & CStr(TicketQuantity - NbEdited) & "/" & CStr(TicketQuantity), MsgBoxStyle.Exclamation, MMessage.FindMessage(73, ELLabel.ETitleMulti))
			End If
			
			MultiEditTicket = bOK
		End If
	End Function
	
	''' <summary>
	''' Sets the form's ticket and price group from the code-and-usage string, prices the ticket in
	''' PriceGroup at the operation's start date, initialises SOperation and adds the sale without
	''' printing; MultiEditTicket prints afterwards through EditTickets.
	''' </summary>
	Private Function MultiAddTicketOperation(ByVal FullTicketCode As GBasic.GBString, ByVal PriceGroup As GData.GPriceGroup, ByRef SupportCode As String) As Boolean
		Dim Usage As Short
		Dim Price As New GBasic.GBDouble
		Dim TicketCodeUsage As New GBasic.GTicketCodeUsage("", FullTicketCode.Value)
		Dim bOK As Boolean
		
		frmSale.DefInstance.MyTicket.Code.Value = TicketCodeUsage.Code
		Usage = TicketCodeUsage.Usage
		TicketCodeUsage = Nothing
		
		GDataGDGlobal_definst.GD.FindPriceGroup(UI.CompanyCode, SOperation.PriceGroupCode, frmSale.DefInstance.MyPriceGroup)
		GDataGDGlobal_definst.GD.FindTicketWithoutKeyInPG(frmSale.DefInstance.MyPriceGroup.CompanyCode, frmSale.DefInstance.MyPriceGroup.Code, UI.CompanyCode, frmSale.DefInstance.MyTicket.Code, Usage, frmSale.DefInstance.MyTicket)
		PriceGroup.FindPriceWithDate(frmSale.DefInstance.MyTicket, Usage, GDataGDGlobal_definst.GD.MainCurrency.Code, SOperation.StartValidityDate, Price, True)
		GDataGDGlobal_definst.GD.TicketToEdit = frmSale.DefInstance.MyTicket
		
		Call MultiInitSOperation(SOperation, GSale.GDeclaration.EOperation.EReturn, frmSale.DefInstance.MyTicket, Usage, PriceGroup, Price.Value)
		' The end validity date is calculated after initialisation, from the usage and start date
		' just copied.
		frmSale.DefInstance.MyTicket.CalculateStopValidityDateInPG(PriceGroup, SOperation.StartValidityDate, SOperation.Usage, SOperation.EndValidityDate)
		
		bOK = frmSale.DefInstance.BasicAddSale(False, False, GDeclaration.EEditTicketMode.NoPrint, GDeclaration.ELinkTicketMode.ELTMDefault, False, SupportCode, "", Nothing)
		If Not bOK Then
			GUI.GErrorMessage.Display(GSaleGSLGlobal_definst.GSL.Error, True)
		End If
		
		MultiAddTicketOperation = bOK
	End Function
	
	''' <summary>
	''' Fills an operation for one unit at the given price, taking SOperation's transaction,
	''' contract customer, voucher, currency and start date; the operation type is set to ESale and
	''' NumberOfPrinted starts at -1.
	''' </summary>
	Private Sub MultiInitSOperation(ByRef TmpSOperation As GSale.GSOperation, ByRef OperationType As GSale.GDeclaration.EOperation, ByRef Ticket As GData.GTicket, ByRef Usage As Short, ByRef PriceGroup As GData.GPriceGroup, ByRef Price As Double)
		With TmpSOperation
			.TransactionCode = SOperation.TransactionCode
			.OperationType = GSale.GDeclaration.EOperation.ESale
			.TicketCompanyCode.Value = SOperation.CompanyCode.Value
			.TicketCode.Value = Ticket.Code.Value
			.Usage = Usage
			.TicketMinUnit = Ticket.MinUnit
			.TicketLabel.Value = Ticket.Label.Value
			.ContractCustomerCode.Value = SOperation.ContractCustomerCode.Value
			.Voucher.Value = SOperation.Voucher.Value
			.PriceGroupCode.Value = PriceGroup.Code.Value
			.CurrencyCode.Value = SOperation.CurrencyCode.Value
			.StartValidityDate.Value = SOperation.StartValidityDate.Value
			.Label.Value = .StartValidityDate.DateFormatString() & vbCrLf & Ticket.Label.Value
			.NumberOfPrinted = -1
			.Quantity = 1
			.TicketPrice.Value = Price
			.Amount.Value = Price
			.CurrencyTicketPrice.Value = .Amount.Value
			.CurrencyAmount.Value = .Amount.Value
			.Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(.Amount.Value)
			If GGCLientGGCGlobal_definst.GGC.Client IsNot Nothing Then
				.ClientCode.Value = GGCLientGGCGlobal_definst.GGC.Client.Code.Value
				.ClientCompanyCode.Value = GGCLientGGCGlobal_definst.GGC.Client.CompanyCode.Value
			End If
		End With
		Call GDataGDGlobal_definst.GD.FindTaxRate(Ticket.CompanyCode, Ticket.TaxCode, New GBasic.GBDate(Now), TmpSOperation.TaxRate)
	End Sub
	
	''' <summary>
	''' Lets GGC prepare the badge for editing. When the badge has a contract code and its
	''' management model is found, the model's label goes into GD.LoyaltyContractLabelToEdit.
	''' </summary>
	Public Sub UpdateBadgeHistoInfoToEdit(ByRef BadgeHisto As GGCLient.GBadgeHisto)
		Dim ManagementModel As GBCard.GCardManagementModel = Nothing
		
		GGCLientGGCGlobal_definst.GGC.UpdateBadgeHistoInfoToEdit(BadgeHisto)
		If BadgeHisto.ContractCode.Value <> "" AndAlso GCardGCGlobal_definst.GC.FindManagementModel(BadgeHisto.CompanyCode.Value, BadgeHisto.CardType, BadgeHisto.ContractCode.Value, ManagementModel) Then
			GDataGDGlobal_definst.GD.LoyaltyContractLabelToEdit.Value = ManagementModel.GetLabel
		End If
	End Sub
	
End Class
