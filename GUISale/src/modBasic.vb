' Builds the SELECT statements behind the sale screen's contract-customer and price-group lists,
' and holds one cash desk's ticket and invoice numbering. MakeReqPriceGroup is the entry point for
' price groups: it picks between StandardReqPriceGroup and the contract-specific builders, runs
' the chosen query itself to settle a default code, and returns the SQL for the caller to reuse.
' PriceGroupOfContractCustomerWithDefaultPG branches on contract type; for some types it first
' runs queries that collect the contract's allowed codes into an IN list. The list queries are
' filtered by the current cash desk model from GGlobal.UI and, in most branches, by the code
' limitations held on frmSale.DefInstance. GSCashdesk delegates persistence to GGlobal.MSCashDesk
' and keeps a stored last-ticket marker in step with its ticket counter.
Option Strict Off
Option Explicit On
Imports GSale,GCard

#If UseFactory Then
Imports GDriverFactory
#End If

''' <summary>
''' Stateless helper: every member is Shared and only reads global settings and the sale form's
''' limitation lists.
''' </summary>
Public Class GSaleManager

    ''' <summary>
    ''' Only builds the query; it is not run here. Rows come back as tCode, the trimmed code, and
    ''' CodeName, a display label.
    ''' </summary>
    Public Shared Function MakeReqContractCustomer() As String
        Dim OutQuery As String

        ' eOrderCode shows "code name". Any other B2BOrderBy value shows "name (code)".
        If GGlobal.UI.Company.B2BOrderBy = GData.GDeclaration.EOrderContractCustomer.eOrderCode Then
            OutQuery = " SELECT LTRIM(rtrim(ContractCustomer_Code)) AS tCode,ContractCustomer_Code+' '+ContractCustomer_Name  AS CodeName"
        Else
            OutQuery = " SELECT LTRIM(rtrim(ContractCustomer_Code)) AS tCode,ContractCustomer_Name+' ('+LTRIM(rtrim(ContractCustomer_Code)) + ')' AS CodeName"
        End If
        OutQuery = OutQuery & " FROM TmpCDMContractCustomer"
        OutQuery = OutQuery & " WHERE ContractCustomer_CompanyCode" & GGlobal.UI.CompanyCode.VBtoSQLEgal
        OutQuery = OutQuery & " AND CashDeskModel_CompanyCode" & GGlobal.UI.CashDeskModel.CompanyCode.VBtoSQLEgal
        OutQuery = OutQuery & " AND CashDeskModel_Code" & GGlobal.UI.CashDeskModel.Code.VBtoSQLEgal
        ' Adds the restriction that LimitationList builds from the codes held on the sale form.
        OutQuery = OutQuery & GGlobal.LimitationList(" AND ContractCustomer_Code ", frmSale.DefInstance.ContractCustomerCodes, True)

        OutQuery = OutQuery & " ORDER BY"
        ' This must repeat the test above so that the sort key matches the start of the label.
        If GGlobal.UI.Company.B2BOrderBy = GData.GDeclaration.EOrderContractCustomer.eOrderCode Then
            OutQuery = OutQuery & " ContractCustomer_Code"
        Else
            OutQuery = OutQuery & " ContractCustomer_Name"
        End If

        Return (OutQuery)
    End Function

    ''' <summary>
    ''' Returns the price group list SQL and sets DefaultPGCode to the code to preselect. The
    ''' precedence is: the contract's privileged group if it is in the rows, then the configured
    ''' DefaultPriceGroup if it is in the rows, then the first row, and finally the configured
    ''' default when nothing was found or no rows came back.
    ''' </summary>
    Public Shared Function MakeReqPriceGroup(ByVal B2BCustomer As GData.GContractCustomer, ByRef DefaultPGCode As String) As String
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim Res As Integer
        Dim Found As Boolean
        Dim B2BDefault As String = ""
        Dim HasDefaultPriceGroup As Boolean
        Dim DefPriceGroupFound As Boolean
        Dim OutQuery As String

        ' With no contract customer, B2BDefault stays "", so only the configured default and the
        ' first row can win.
        If B2BCustomer Is Nothing Then
            OutQuery = StandardReqPriceGroup(GGlobal.UI.CompanyCode)
            Found = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(OutQuery, RS, Res)
        Else
            OutQuery = PriceGroupOfContractCustomerWithDefaultPG(B2BCustomer, B2BDefault)
            Found = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(OutQuery, RS, Res)
            ' The contract query found nothing, so the code falls back. A loyalty sale reruns the
            ' standard list. Otherwise only the returned SQL is swapped for the contract query,
            ' and the default is settled from the earlier result.
            If Found = False Or Res = 0 Then
                If Not GGlobal.SMClient.SaleWithLoyalty Then
                    OutQuery = PriceGroupOfContractCustomer(B2BCustomer)
                Else
                    OutQuery = StandardReqPriceGroup(GGlobal.UI.CompanyCode)

                    ' Releases the empty result set before RS is reused for the new query.
                    If RS IsNot Nothing Then RS.Close()
                    Found = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(OutQuery, RS, Res)
                End If
            End If
        End If

        If Found Then
            ' The scan stops at B2BDefault, since it always wins. It also stops at the configured
            ' default when no B2BDefault is pending. For example, with rows A, B, C, B2BDefault
            ' "C" and configured default "B", the scan marks B and continues, then stops at C, so
            ' the result is C.
            While Not RS.EOF
                DefaultPGCode = GBasic.GBString.ConvertFromSQL(CType(RS.rdoColumns("tCode").Value, String))
                If DefaultPGCode = B2BDefault Then
                    DefPriceGroupFound = True
                    Exit While
                End If
                If DefaultPGCode = GGlobal.SConfig.DefaultPriceGroup Then
                    HasDefaultPriceGroup = True
                    If B2BDefault = "" Then Exit While

                End If
                RS.MoveNext()
            End While

            If DefPriceGroupFound Then
                DefaultPGCode = B2BDefault
            ElseIf HasDefaultPriceGroup Then
                DefaultPGCode = GGlobal.SConfig.DefaultPriceGroup
            ElseIf Res Then
                RS.MoveFirst()
                DefaultPGCode = GBasic.GBString.ConvertFromSQL(CType(RS.rdoColumns("tCode").Value, String))
            Else
                DefaultPGCode = GGlobal.SConfig.DefaultPriceGroup
            End If
            RS.Close()
        Else
            DefaultPGCode = GGlobal.SConfig.DefaultPriceGroup
        End If
        Return (OutQuery)
    End Function

    ''' <summary>
    ''' Lists the price groups of the given company, which can be the UI company or the ticket
    ''' company. It leaves out the reserved price group and keeps to the current cash desk model and
    ''' the sale form's limitation list, ordered by code.
    ''' </summary>
    Public Shared Function StandardReqPriceGroup(ByVal CompanyCode As GBasic.GBString) As String
        Dim OutQuery As String
        ' This is a GBBoolean so that VBtoSQL renders the true literal in the format of the
        ' database's BaseType.
        Dim BeginSale As GBasic.GBBoolean = New GBasic.GBBoolean
        BeginSale.Value = True

        OutQuery = " SELECT LTRIM(rtrim(PriceGroup_Code)) AS tCode,PriceGroup_Code+' '+PriceGroup_Label AS CodeLabel"
        OutQuery = OutQuery & " FROM TmpCDMPriceGroup"
        OutQuery = OutQuery & " WHERE PriceGroup_CompanyCode" & CompanyCode.VBtoSQLEgal
        OutQuery = OutQuery & " AND PriceGroup_Code" & UpgradeSupport.GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLDiff
        'Reload on card: the sale flag is not checked while a card is in progress
        If Not GGlobal.SMMagCard.IsCardInProgress() Then OutQuery = OutQuery & " AND PriceGroup_Sale=" & BeginSale.VBtoSQL(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType)
        ' When loyalty cards are allowed but this sale is not a loyalty sale, the loyalty fragment
        ' is added. It gets an " AND " prefix only when it is not empty. IIf evaluates both
        ' branches, so AddReqSaleWithLoyalty is called more than once.
        If GGlobal.SMClient.IsLoyaltyCardAllowed And Not GGlobal.SMClient.SaleWithLoyalty Then
            OutQuery = OutQuery & IIf(GGlobal.SMClient.AddReqSaleWithLoyalty = "", GGlobal.SMClient.AddReqSaleWithLoyalty(), " AND " & GGlobal.SMClient.AddReqSaleWithLoyalty())

        End If

        OutQuery = OutQuery & " AND CashDeskModel_CompanyCode" & GGlobal.UI.CashDeskModel.CompanyCode.VBtoSQLEgal
        OutQuery = OutQuery & " AND CashDeskModel_Code" & GGlobal.UI.CashDeskModel.Code.VBtoSQLEgal
        OutQuery = OutQuery & GGlobal.LimitationList(" AND PriceGroup_Code ", frmSale.DefInstance.PriceGroupCodes, True)

        OutQuery = OutQuery & " ORDER BY PriceGroup_Code"

        Return (OutQuery)
    End Function

    ''' <summary>
    ''' Same query as the WithDefaultPG variant; the contract's privileged price group is discarded.
    ''' </summary>
    Public Shared Function PriceGroupOfContractCustomer(ByVal ContractCustomer As GData.GContractCustomer) As String
        Dim DefaultPriceGroup As String = ""
        Return (PriceGroupOfContractCustomerWithDefaultPG(ContractCustomer, DefaultPriceGroup))
    End Function

    ''' <summary>
    ''' Returns list SQL (tCode, CodeLabel) suited to the contract type. It sets DefaultPriceGroup
    ''' to the contract's privileged group for the card, flight ticket, ride and communication
    ''' types. A contract type not listed below, or a bed day or reservation contract without a
    ''' price group code, returns "".
    ''' </summary>
    Public Shared Function PriceGroupOfContractCustomerWithDefaultPG(ByVal ContractCustomer As GData.GContractCustomer, ByRef DefaultPriceGroup As String) As String
        Dim CodeList As GBasic.GBString = New GBasic.GBString
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim A As Integer
        Dim CodeListSQl As String = ""
        Dim GComponent As Object = Nothing
        Dim Found As Boolean
        Dim OutQuery As String

        ' Reset so the caller gets "" on every path that does not find a privileged group.
        DefaultPriceGroup = ""
        OutQuery = ""
        Select Case ContractCustomer.ContractType
            Case GData.GDeclaration.EContractCUType.eCC_Ticket
                ' Ticket contracts use the standard list, built for the ticket company instead of
                ' the UI company.
                OutQuery = StandardReqPriceGroup(GGlobal.SOperation.TicketCompanyCode)

            Case GData.GDeclaration.EContractCUType.eCC_Card
                Dim MContract As GData.GContract

                MContract = New GData.GContract
                Found = UpgradeSupport.GDataGDGlobal_definst.GD.FindContract(ContractCustomer.Contract_CompanyCode, ContractCustomer.Contract_Code, MContract)
                If Found Then DefaultPriceGroup = MContract.PrivilegedPriceGroup.Value

                ' The join keeps only groups linked to this contract in ContractPriceGroup that
                ' also exist for the current cash desk model.
                OutQuery = " SELECT LTRIM(rtrim(TmpCDMPriceGroup.PriceGroup_Code)) AS tCode,"
                OutQuery = OutQuery & "LTRIM(rtrim(TmpCDMPriceGroup.PriceGroup_Code))+' '+TmpCDMPriceGroup.PriceGroup_Label AS CodeLabel"
                OutQuery = OutQuery & " FROM ContractPriceGroup,TmpCDMPriceGroup"
                OutQuery = OutQuery & " WHERE ContractPriceGroup.CompanyCode" & MContract.CompanyCode.VBtoSQLEgal()
                OutQuery = OutQuery & " AND ContractPriceGroup.Contract_Code" & MContract.Code.VBtoSQLEgal()
                OutQuery = OutQuery & " AND TmpCDMPriceGroup.PriceGroup_CompanyCode=ContractPriceGroup.CompanyCode"
                OutQuery = OutQuery & " AND TmpCDMPriceGroup.PriceGroup_Code=ContractPriceGroup.PriceGroup_Code"
                If GGlobal.SMClient.IsClientAllowed Then
                    ' The fragment is appended after "TmpCDMPriceGroup.", so it has to start with
                    ' a column of that table.
                    OutQuery = OutQuery & " AND TmpCDMPriceGroup." & GGlobal.SMClient.AddReqSaleWithLoyalty()
                End If
                OutQuery = OutQuery & " AND TmpCDMPriceGroup.CashDeskModel_CompanyCode" & GGlobal.UI.CashDeskModel.CompanyCode.VBtoSQLEgal
                OutQuery = OutQuery & " AND TmpCDMPriceGroup.CashDeskModel_Code" & GGlobal.UI.CashDeskModel.Code.VBtoSQLEgal
                OutQuery = OutQuery & " ORDER BY TmpCDMPriceGroup.PriceGroup_Code"

            ' A bed day contract carries a single price group code, so the list is that one group.
            ' If the code is empty, no query is built.
            Case GData.GDeclaration.EContractCUType.eCC_BedDay
                Dim MContract As GDCBedDay.GContract

                MContract = Nothing
                Found = UpgradeSupport.GDataGDGlobal_definst.GD.GDCBedDay.FindContract(ContractCustomer.Contract_CompanyCode, ContractCustomer.Contract_Code, MContract)
                If MContract.PriceGroup_Code.Value <> "" Then
                    OutQuery = " SELECT LTRIM(rtrim(PriceGroup_Code)) AS tCode,PriceGroup_Code+' '+ PriceGroup_Label AS CodeLabel"
                    OutQuery = OutQuery & " FROM TmpCDMPriceGroup"
                    OutQuery = OutQuery & " WHERE TmpCDMPriceGroup.PriceGroup_CompanyCode" & MContract.CompanyCode.VBtoSQLEgal
                    OutQuery = OutQuery & " AND TmpCDMPriceGroup.PriceGroup_Code" & MContract.PriceGroup_Code.VBtoSQLEgal
                    ' In a loyalty sale the form's limitation list is cleared instead of applied.
                    If Not GGlobal.SMClient.SaleWithLoyalty Then
                        OutQuery = OutQuery & GGlobal.LimitationList(" AND TmpCDMPriceGroup.PriceGroup_Code ", frmSale.DefInstance.PriceGroupCodes, True)
                    Else : frmSale.DefInstance.PriceGroupCodes = Nothing
                    End If
                    OutQuery = OutQuery & " AND TmpCDMPriceGroup.CashDeskModel_CompanyCode" & GGlobal.UI.CashDeskModel.CompanyCode.VBtoSQLEgal
                    OutQuery = OutQuery & " AND TmpCDMPriceGroup.CashDeskModel_Code" & GGlobal.UI.CashDeskModel.Code.VBtoSQLEgal
                    OutQuery = OutQuery & " ORDER BY TmpCDMPriceGroup.PriceGroup_Code"
                End If

            ' Flight ticket and ride contracts share this logic through the late-bound GComponent,
            ' which Option Strict Off permits. This works only because both components expose
            ' FindContract and ExecuteQueryWithResult.
            Case GData.GDeclaration.EContractCUType.eCC_FlightTicket, GData.GDeclaration.EContractCUType.eCC_Ride
                Dim MContract As Object = Nothing

                Select Case ContractCustomer.ContractType
                    Case GData.GDeclaration.EContractCUType.eCC_FlightTicket
                        GComponent = UpgradeSupport.GDataGDGlobal_definst.GD.GDCB

                    Case GData.GDeclaration.EContractCUType.eCC_Ride
                        GComponent = UpgradeSupport.GDataGDGlobal_definst.GD.GDCRide
                End Select
                Found = GComponent.FindContract(ContractCustomer.Contract_CompanyCode, ContractCustomer.Contract_Code, MContract)
                If Found Then DefaultPriceGroup = MContract.PrivilegedPriceGroup.Value

                ' First pass: the contract's codes that also pass the sale form's limitation list.
                OutQuery = "SELECT PriceGroup_Code FROM ContractPriceGroup"
                OutQuery = OutQuery & " WHERE CompanyCode" & MContract.CompanyCode.VBtoSQLEgal
                OutQuery = OutQuery & " AND Contract_Code" & MContract.code.VBtoSQLEgal
                OutQuery = OutQuery & GGlobal.LimitationList(" AND PriceGroup_Code ", frmSale.DefInstance.PriceGroupCodes, True)

                Found = GComponent.ExecuteQueryWithResult(OutQuery, RS, A)
                ' The comparison binds tighter than And, so this reads Found And (A = 0). When the
                ' limitation leaves nothing, the contract's codes are fetched again without it,
                ' and the form's limitation list is cleared for later queries.
                If Found And A = 0 Then
                    If RS IsNot Nothing Then RS.Close()

                    OutQuery = "SELECT PriceGroup_Code FROM ContractPriceGroup"
                    OutQuery = OutQuery & " WHERE CompanyCode" & MContract.CompanyCode.VBtoSQLEgal
                    OutQuery = OutQuery & " AND Contract_Code" & MContract.code.VBtoSQLEgal
                    Found = GComponent.ExecuteQueryWithResult(OutQuery, RS, A)
                    frmSale.DefInstance.PriceGroupCodes = Nothing
                End If

                ' Under Option Strict Off, True becomes -1, and -1 And A equals A. For example,
                ' Found with 3 rows gives 3, which counts as True, while 0 rows gives False.
                If Found And A Then
                    ' Builds " in (x,y)" from the rows. A comma goes in only when another row
                    ' follows, so two codes give "in (" + first + "," + second + ")".
                    CodeListSQl = " in ("
                    While Not RS.EOF
                        CodeList.SQLToVB(CType(RS.rdoColumns("PriceGroup_Code").Value, String))
                        CodeListSQl = CodeListSQl & CodeList.VBtoSQL
                        RS.MoveNext()
                        If Not RS.EOF Then CodeListSQl = CodeListSQl & ","
                    End While
                    CodeListSQl = CodeListSQl & ")"
                End If
                If RS IsNot Nothing Then RS.Close()
                ' When no codes were collected, " IS NULL" keeps the final SQL valid instead of
                ' producing an empty IN list.
                If CodeListSQl = "" Then CodeListSQl = " IS NULL"
                OutQuery = " SELECT LTRIM(rtrim(PriceGroup_Code)) AS tCode,PriceGroup_Code+' '+ PriceGroup_Label AS CodeLabel"
                OutQuery = OutQuery & " FROM TmpCDMPriceGroup"
                OutQuery = OutQuery & " WHERE TmpCDMPriceGroup.PriceGroup_CompanyCode" & MContract.CompanyCode.VBtoSQLEgal
                OutQuery = OutQuery & " AND TmpCDMPriceGroup.PriceGroup_Code " & CodeListSQl
                OutQuery = OutQuery & " AND TmpCDMPriceGroup.CashDeskModel_CompanyCode" & GGlobal.UI.CashDeskModel.CompanyCode.VBtoSQLEgal
                OutQuery = OutQuery & " AND TmpCDMPriceGroup.CashDeskModel_Code" & GGlobal.UI.CashDeskModel.Code.VBtoSQLEgal
                OutQuery = OutQuery & " ORDER BY TmpCDMPriceGroup.PriceGroup_Code"

            ' Same as the bed day case, except the form's limitation list always applies.
            Case GData.GDeclaration.EContractCUType.eCC_FlightReservation
                Dim MContract As GDCReservation.GContract

                MContract = Nothing
                Found = UpgradeSupport.GDataGDGlobal_definst.GD.GDCReservation.FindContract(ContractCustomer.Contract_CompanyCode, ContractCustomer.Contract_Code, MContract)
                If MContract.PriceGroup_Code.Value <> "" Then
                    OutQuery = " SELECT LTRIM(rtrim(PriceGroup_Code)) AS tCode,PriceGroup_Code+' '+ PriceGroup_Label AS CodeLabel"
                    OutQuery = OutQuery & " FROM TmpCDMPriceGroup"
                    OutQuery = OutQuery & " WHERE TmpCDMPriceGroup.PriceGroup_CompanyCode" & MContract.CompanyCode.VBtoSQLEgal
                    OutQuery = OutQuery & " AND TmpCDMPriceGroup.PriceGroup_Code" & MContract.PriceGroup_Code.VBtoSQLEgal
                    OutQuery = OutQuery & GGlobal.LimitationList(" AND TmpCDMPriceGroup.PriceGroup_Code ", frmSale.DefInstance.PriceGroupCodes, True)

                    OutQuery = OutQuery & " AND TmpCDMPriceGroup.CashDeskModel_CompanyCode" & GGlobal.UI.CashDeskModel.CompanyCode.VBtoSQLEgal
                    OutQuery = OutQuery & " AND TmpCDMPriceGroup.CashDeskModel_Code" & GGlobal.UI.CashDeskModel.Code.VBtoSQLEgal
                    OutQuery = OutQuery & " ORDER BY TmpCDMPriceGroup.PriceGroup_Code"
                End If

            ' Works like the flight ticket and ride case but goes through GDCComm. It only
            ' considers ContractPriceGroup rows with PGType 0 and adds the loyalty clause after
            ' the cash desk filters.
            Case GData.GDeclaration.EContractCUType.eCC_Comm
                Dim MContract As GDCComm.GContract

                MContract = Nothing
                Found = UpgradeSupport.GDataGDGlobal_definst.GD.GDCComm.FindContract(ContractCustomer.Contract_CompanyCode, ContractCustomer.Contract_Code, MContract)
                If Found Then DefaultPriceGroup = MContract.PrivilegedPriceGroup.Value

                OutQuery = "SELECT PriceGroup_Code FROM ContractPriceGroup"
                OutQuery = OutQuery & " WHERE CompanyCode" & MContract.CompanyCode.VBtoSQLEgal
                OutQuery = OutQuery & " AND Contract_Code" & MContract.Code.VBtoSQLEgal
                OutQuery = OutQuery & " AND PGType=" & 0
                OutQuery = OutQuery & GGlobal.LimitationList(" AND PriceGroup_Code ", frmSale.DefInstance.PriceGroupCodes, True)

                Found = UpgradeSupport.GDataGDGlobal_definst.GD.GDCComm.ExecuteQueryWithResult(OutQuery, RS, A)
                ' When the limitation leaves no code, the query runs again without it and the
                ' form's limitation list is cleared, as in the flight ticket and ride case.
                If Found And A = 0 Then
                    If RS IsNot Nothing Then RS.Close()

                    OutQuery = "SELECT PriceGroup_Code FROM ContractPriceGroup"
                    OutQuery = OutQuery & " WHERE CompanyCode" & MContract.CompanyCode.VBtoSQLEgal
                    OutQuery = OutQuery & " AND Contract_Code" & MContract.Code.VBtoSQLEgal
                    OutQuery = OutQuery & " AND PGType=" & 0

                    Found = UpgradeSupport.GDataGDGlobal_definst.GD.GDCComm.ExecuteQueryWithResult(OutQuery, RS, A)
                    frmSale.DefInstance.PriceGroupCodes = Nothing
                End If

                If Found And A Then
                    CodeListSQl = " in ("
                    While Not RS.EOF
                        CodeList.SQLToVB(CType(RS.rdoColumns("PriceGroup_Code").Value, String))
                        CodeListSQl = CodeListSQl & CodeList.VBtoSQL
                        RS.MoveNext()
                        If Not RS.EOF Then CodeListSQl = CodeListSQl & ","
                    End While
                    CodeListSQl = CodeListSQl & ")"
                End If
                If RS IsNot Nothing Then RS.Close()

                ' Keeps the final query valid when the contract yielded no codes.
                If CodeListSQl = "" Then CodeListSQl = " IS NULL"
                OutQuery = "SELECT LTRIM(rtrim(PriceGroup_Code)) AS tCode,PriceGroup_Code+' '+ PriceGroup_Label As CodeLabel"
                OutQuery = OutQuery & " FROM TmpCDMPriceGroup"
                OutQuery = OutQuery & " WHERE TmpCDMPriceGroup.PriceGroup_CompanyCode" & MContract.CompanyCode.VBtoSQLEgal
                OutQuery = OutQuery & " AND TmpCDMPriceGroup.PriceGroup_Code " & CodeListSQl
                OutQuery = OutQuery & " AND TmpCDMPriceGroup.CashDeskModel_CompanyCode" & GGlobal.UI.CashDeskModel.CompanyCode.VBtoSQLEgal
                OutQuery = OutQuery & " AND TmpCDMPriceGroup.CashDeskModel_Code" & GGlobal.UI.CashDeskModel.Code.VBtoSQLEgal
                If GGlobal.SMClient.IsClientAllowed Then
                    OutQuery = OutQuery & " AND TmpCDMPriceGroup." & GGlobal.SMClient.AddReqSaleWithLoyalty()
                End If
                OutQuery = OutQuery & " ORDER BY TmpCDMPriceGroup.PriceGroup_Code"
        End Select

        Return (OutQuery)
    End Function
End Class

''' <summary>
''' Holds one cash desk's identity and its ticket and invoice counters. NumTicket - 1 is treated as
''' the number of the last ticket produced.
''' </summary>
Friend Class GSCashdesk
	Private mvarCompanyCode As GBasic.GBString
	Private mvarCashDeskCode As GBasic.GBString
	Private mvarNumTicket As Integer
	Private mvarNumInvoice As Integer

	Public Property CompanyCode() As GBasic.GBString
		Get
			CompanyCode = mvarCompanyCode
		End Get
		Set(ByVal value As GBasic.GBString)
			mvarCompanyCode = value
		End Set
	End Property

	Public Property CashDeskCode() As GBasic.GBString
		Get
			CashDeskCode = mvarCashDeskCode
		End Get
		Set(ByVal value As GBasic.GBString)
			mvarCashDeskCode = value
		End Set
	End Property

    Public Property NumTicket() As Integer
        Get
            Return mvarNumTicket
        End Get
        Set(ByVal value As Integer)
            mvarNumTicket = value
        End Set
    End Property

    Public Property NumInvoice() As Integer
        Get
            Return mvarNumInvoice
        End Get
        Set(ByVal value As Integer)
            mvarNumInvoice = value
        End Set
    End Property

	''' <summary>
	''' Persistence is delegated to MSCashDesk, and GCommit is passed through by reference.
	''' </summary>
	Public Function AddNew(ByRef GCommit As Boolean) As Boolean
		AddNew = GGlobal.MSCashDesk.AddNewSCashDesk(Me, GCommit)
	End Function

	''' <summary>
	''' The last-ticket marker is stored first, and only when GPath and GCurrentPath match after
	''' trimming, ignoring case. The cash desk record is saved in every case.
	''' </summary>
	Public Function Update(ByRef GCommit As Boolean) As Boolean
		If UCase(Trim(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath)) = UCase(Trim(UpgradeSupport.GBasicGBGlobal_definst.GB.GCurrentPath)) Then
			UpgradeSupport.GBasicGBGlobal_definst.GB.LastTicketProducedStore(NumTicket - 1)
		End If
		Update = GGlobal.MSCashDesk.UpdateSCashDesk(Me, GCommit)
	End Function

	''' <summary>
	''' Checks the global SCashDesk's counter, not this instance's. It returns False when the stored
	''' marker cannot be read or when the counter is behind it. For example, NumTicket 101 gives
	''' 100, which passes against a stored 98 and fails against a stored 105. A stored 0 passes and
	''' is replaced by 100.
	''' </summary>
	Public Function CheckAgainstPiracy() As Boolean
		Dim dbLastTicketNum As Integer
		Dim TicketNum As Integer
		Dim OK As Boolean

		TicketNum = GGlobal.SCashDesk.NumTicket - 1
		OK = UpgradeSupport.GBasicGBGlobal_definst.GB.LastTicketProducedRead(dbLastTicketNum)
		If OK Then
			OK = (TicketNum >= dbLastTicketNum)
			If dbLastTicketNum = 0 Then UpgradeSupport.GBasicGBGlobal_definst.GB.LastTicketProducedStore(TicketNum)
		End If
		CheckAgainstPiracy = OK
	End Function

	''' <summary>
	''' Gives both code properties empty GBString objects so they are not Nothing right after
	''' construction.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		CompanyCode = New GBasic.GBString
		CashDeskCode = New GBasic.GBString
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub

	Private Sub Class_Terminate_Renamed()
		CompanyCode = Nothing
		CashDeskCode = Nothing
	End Sub
	''' <summary>
	''' Finalization drops the two code references before base cleanup runs.
	''' </summary>
	Protected Overrides Sub Finalize()
		Class_Terminate_Renamed()
		MyBase.Finalize()
	End Sub
End Class
