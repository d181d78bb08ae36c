Imports GBasic

''' <summary>
''' The operations of the session in use: their kinds, their lookups and enumerations, the
''' amounts of a transaction and of the session, the searches of the sale screen, the in-use check
''' of the extra information, and the files through which other programs hand operations over.
''' </summary>
Partial Public Class GGSale
    ''' <summary>The enumerations that a FindFirst begins and a FindNext goes on with.</summary>
    Friend Enum ECursor
        Transaction
        Payment
        ToEdit
        LinkTicket
        LinkCaution
        SaleSupport
        SaleMoreInfo
        PaymentMoreInfo
        [Error]
    End Enum

    Private ReadOnly m_Cursors As New Dictionary(Of ECursor, Queue(Of DataRow))
    Private ReadOnly m_CursorOwners As New Dictionary(Of ECursor, Dictionary(Of ECursor, Queue(Of DataRow)))

    Friend Sub StartCursor(ByVal Kind As ECursor, ByVal Rows As DataTable, Optional ByVal Owner As Dictionary(Of ECursor, Queue(Of DataRow)) = Nothing)
        Dim cursors As Dictionary(Of ECursor, Queue(Of DataRow)) = If(Owner, m_Cursors)
        cursors(Kind) = If(Rows Is Nothing, New Queue(Of DataRow), New Queue(Of DataRow)(Rows.Rows.Cast(Of DataRow)()))
        m_CursorOwners(Kind) = cursors
    End Sub

    Friend Function NextRow(ByVal Kind As ECursor, Optional ByVal Owner As Dictionary(Of ECursor, Queue(Of DataRow)) = Nothing) As DataRow
        Dim cursors As Dictionary(Of ECursor, Queue(Of DataRow)) = If(Owner, m_Cursors)
        Dim rows As Queue(Of DataRow) = Nothing
        If Not cursors.TryGetValue(Kind, rows) OrElse rows.Count = 0 Then Return Nothing
        Return rows.Dequeue()
    End Function

    Friend Function NextOfCursor(ByVal Kind As ECursor, ByRef SOperation As GSOperation, Optional ByVal Owner As Dictionary(Of ECursor, Queue(Of DataRow)) = Nothing) As Boolean
        Dim row As DataRow = NextRow(Kind, Owner)
        If row Is Nothing Then Return False
        If SOperation Is Nothing Then SOperation = New GSOperation()
        SOperation.Read(row)
        Return True
    End Function

    Private Sub EndCursor(ByVal Kind As ECursor)
        Dim cursors As Dictionary(Of ECursor, Queue(Of DataRow)) = Nothing
        If m_CursorOwners.TryGetValue(Kind, cursors) Then cursors.Remove(Kind)
        m_CursorOwners.Remove(Kind)
    End Sub

    Public Sub EndFindSOperationFromTransaction()
        EndCursor(ECursor.Transaction)
    End Sub

    Public Sub EndFindPaymentOperationFromTransaction()
        EndCursor(ECursor.Payment)
    End Sub

    Public Sub EndFindSOperationLinkTicket()
        EndCursor(ECursor.LinkTicket)
    End Sub

    Public Sub EndFindSOperationLinkCaution()
        EndCursor(ECursor.LinkCaution)
    End Sub

    Public Sub EndFindSSaleMoreInfo()
        EndCursor(ECursor.SaleMoreInfo)
    End Sub

    Public Sub EndFindSPaymentMoreInfo()
        EndCursor(ECursor.PaymentMoreInfo)
    End Sub

    ''' <summary>The next operation of the transaction that SCashState.FindFirstSOperationFromTransaction began.</summary>
    Public Function FindNextSOperationFromTransaction(ByRef SOperation As GSOperation) As Boolean
        Return NextOfCursor(ECursor.Transaction, SOperation)
    End Function

    ' ---- Kinds of operations ----

    ''' <summary>A sale line, its cancel, and their link lines.</summary>
    Public Function IsSaleOperation(ByVal OperationType As EOperation) As Boolean
        Select Case OperationType
            Case EOperation.EOPSale, EOperation.EOPSaleNotCounted, EOperation.EOPCancellation, EOperation.EOPCancellationNotCounted
                Return True
        End Select
        Return False
    End Function

    ''' <summary>A voucher line of a contract customer, its cancel, and their link lines.</summary>
    Public Function IsVoucherOperation(ByVal OperationType As EOperation) As Boolean
        Select Case OperationType
            Case EOperation.EOPAutomaticReturn, EOperation.EOPAutomaticReturnNotCounted, EOperation.EOPAutomaticReturnCancellation, EOperation.EOPAutomaticReturnCancellationNotCounted
                Return True
        End Select
        Return False
    End Function

    ''' <summary>A cancel of a sale or of a voucher, and their link lines.</summary>
    Public Function IsCancelOperation(ByVal OperationType As EOperation) As Boolean
        Select Case OperationType
            Case EOperation.EOPCancellation, EOperation.EOPCancellationNotCounted, EOperation.EOPAutomaticReturnCancellation, EOperation.EOPAutomaticReturnCancellationNotCounted
                Return True
        End Select
        Return False
    End Function

    ''' <summary>A ticket line that is not a link line.</summary>
    Public Function IsMainOperation(ByVal OperationType As EOperation) As Boolean
        Select Case OperationType
            Case EOperation.EOPSale, EOperation.EOPAutomaticReturn, EOperation.EOPCancellation, EOperation.EOPAutomaticReturnCancellation
                Return True
        End Select
        Return False
    End Function

    ''' <summary>A link line: a link ticket or a deposit, which points to its main line.</summary>
    Public Function IsLinkOperation(ByVal OperationType As EOperation) As Boolean
        Select Case OperationType
            Case EOperation.EOPSaleNotCounted, EOperation.EOPCancellationNotCounted, EOperation.EOPAutomaticReturnNotCounted, EOperation.EOPAutomaticReturnCancellationNotCounted
                Return True
        End Select
        Return False
    End Function

    ''' <summary>A payment or a change given back.</summary>
    Public Function IsPaymentOperation(ByVal OperationType As EOperation) As Boolean
        Return OperationType = EOperation.EOPPayment OrElse OperationType = EOperation.EOPChange
    End Function

    ''' <summary>The link types, as an SQL list: "(7, 9, 10, 12)".</summary>
    Public Function QueryLinkOperations() As String
        Return "(" & CInt(EOperation.EOPSaleNotCounted) & ", " & CInt(EOperation.EOPCancellationNotCounted) & ", " & CInt(EOperation.EOPAutomaticReturnNotCounted) & ", " & CInt(EOperation.EOPAutomaticReturnCancellationNotCounted) & ")"
    End Function

    ''' <summary>The type of the link lines of a main line of this type (a link type stays itself).</summary>
    Public Function LinkToMainOperation(ByVal OperationType As EOperation) As EOperation
        Select Case OperationType
            Case EOperation.EOPSale : Return EOperation.EOPSaleNotCounted
            Case EOperation.EOPCancellation : Return EOperation.EOPCancellationNotCounted
            Case EOperation.EOPAutomaticReturn : Return EOperation.EOPAutomaticReturnNotCounted
            Case EOperation.EOPAutomaticReturnCancellation : Return EOperation.EOPAutomaticReturnCancellationNotCounted
        End Select
        Return OperationType
    End Function

    ''' <summary>The sale type that a voucher type becomes when the vouchers are sold (other types stay).</summary>
    Public Function VoucherToSaleOperation(ByVal OperationType As EOperation) As EOperation
        Select Case OperationType
            Case EOperation.EOPAutomaticReturn : Return EOperation.EOPSale
            Case EOperation.EOPAutomaticReturnNotCounted : Return EOperation.EOPSaleNotCounted
            Case EOperation.EOPAutomaticReturnCancellation : Return EOperation.EOPCancellation
            Case EOperation.EOPAutomaticReturnCancellationNotCounted : Return EOperation.EOPCancellationNotCounted
        End Select
        Return OperationType
    End Function

    ''' <summary>The amount of an operation as it weighs in the sales: a cancel counts against; a payment, a transaction's first line and a cash line without ticket not at all.</summary>
    Private Function SaleAmount(ByVal OperationType As EOperation, ByVal Amount As Double) As Double
        If IsPaymentOperation(OperationType) OrElse OperationType = EOperation.EOPStar OrElse OperationType = EOperation.EOPCashPu Then Return 0
        Return If(IsCancelOperation(OperationType), -Amount, Amount)
    End Function

    ' ---- Lookups ----

    Private Function SessionKey() As Object()
        Return {m_SCashState.CompanyCode.Value, m_SCashState.InternalRef.Value}
    End Function

    Private Const SessionSql As String = "SELECT * FROM SOperation WHERE CompanyCode = @p0 AND SCashState_InternalRef = @p1"

    ''' <summary>The last operation stored in the session; False when it has none.</summary>
    Public Function FindLastOperation(ByRef SOperation As GSOperation) As Boolean
        Dim rows As DataTable = Query("GGSale", "FindLastOperation", SessionSql & " ORDER BY InternalRef DESC LIMIT 1", SessionKey())
        If rows Is Nothing OrElse rows.Rows.Count = 0 Then Return False
        If SOperation Is Nothing Then SOperation = New GSOperation()
        SOperation.Read(rows.Rows(0))
        Return True
    End Function

    ''' <summary>
    ''' The operation the sale goes on from: the last one of the session. A session without any
    ''' gives the start of its first transaction (transaction 1, InternalRef 0) and False.
    ''' </summary>
    Public Function FindNextOperation(ByRef SOperation As GSOperation) As Boolean
        If SOperation Is Nothing Then SOperation = New GSOperation()
        If FindLastOperation(SOperation) Then Return True
        SOperation.CompanyCode.Value = m_SCashState.CompanyCode.Value
        SOperation.SCashState_InternalRef.Value = m_SCashState.InternalRef.Value
        SOperation.InternalRef = 0
        SOperation.TransactionCode = 1
        SOperation.OperationType = EOperation.EOPStar
        Return False
    End Function

    ''' <summary>The operation of the session with this InternalRef.</summary>
    Public Function FindSOperation(ByVal InternalRef As Double, ByRef SOperation As GSOperation) As Boolean
        Dim rows As DataTable = Query("GGSale", "FindSOperation", SessionSql & " AND InternalRef = @p2", m_SCashState.CompanyCode.Value, m_SCashState.InternalRef.Value, InternalRef)
        If rows Is Nothing Then Return False
        If rows.Rows.Count = 0 Then Return Fail("GGSale", "FindSOperation", "Operation not found", CStr(InternalRef))
        If SOperation Is Nothing Then SOperation = New GSOperation()
        SOperation.Read(rows.Rows(0))
        Return True
    End Function

    ''' <summary>The first main line, or link line printed apart, of a transaction still to print; FindNextSOperationToEdit gives the next ones.</summary>
    Public Function FindFirstSOperationToEdit(ByVal TransactionCode As Integer, ByRef SOperation As GSOperation) As Boolean
        StartCursor(ECursor.ToEdit, Query("GGSale", "FindFirstSOperationToEdit", SessionSql & " AND TransactionCode = @p2 AND NumberOfPrinted = -1 AND (OperationType IN (@p3, @p4, @p5, @p6) OR OperationType IN " & QueryLinkOperations() & ") ORDER BY InternalRef", m_SCashState.CompanyCode.Value, m_SCashState.InternalRef.Value, TransactionCode, CInt(EOperation.EOPSale), CInt(EOperation.EOPAutomaticReturn), CInt(EOperation.EOPCancellation), CInt(EOperation.EOPAutomaticReturnCancellation)))
        Return FindNextSOperationToEdit(SOperation)
    End Function

    Public Function FindNextSOperationToEdit(ByRef SOperation As GSOperation) As Boolean
        Return NextOfCursor(ECursor.ToEdit, SOperation)
    End Function

    ''' <summary>
    ''' The first line of a transaction, from FirstInternalRef on, whose printing has begun and is
    ''' not over (tickets or duplicates left); FoundInternalRef gets its InternalRef.
    ''' </summary>
    Public Function FindSOperationInProcess(ByVal TransactionCode As Integer, ByVal FirstInternalRef As Double, ByRef FoundInternalRef As Integer, ByRef SOperation As GSOperation) As Boolean
        Dim rows As DataTable = Query("GGSale", "FindSOperationInProcess", SessionSql & " AND TransactionCode = @p2 AND InternalRef >= @p3 AND NumberOfPrinted >= 0 AND (NumberOfPrinted < ABS(Quantity) OR (NumberOfDuplicate >= 0 AND NumberOfDuplicate < ABS(Quantity))) ORDER BY InternalRef LIMIT 1", m_SCashState.CompanyCode.Value, m_SCashState.InternalRef.Value, TransactionCode, FirstInternalRef)
        If rows Is Nothing OrElse rows.Rows.Count = 0 Then Return False
        If SOperation Is Nothing Then SOperation = New GSOperation()
        SOperation.Read(rows.Rows(0))
        FoundInternalRef = CInt(SOperation.InternalRef)
        Return True
    End Function

    ''' <summary>
    ''' Gives an operation the next ticket numbers of the session: its first number follows the
    ''' last one given, which moves on by its quantity.
    ''' </summary>
    Public Function SetNumFirstTicket(ByVal SOperation As GSOperation, ByVal GCommit As Boolean) As Boolean
        SOperation.NumFirstTicket = m_SCashState.NumLastTicket + 1
        m_SCashState.NumLastTicket += Math.Abs(SOperation.Quantity)
        Return m_SCashState.Update(GCommit)
    End Function

    ' ---- Amounts ----

    ''' <summary>The operations of a transaction of the session (every transaction when TransactionCode is 0).</summary>
    Private Function TransactionRows(ByVal TransactionCode As Integer, ByVal Method As String) As DataTable
        If TransactionCode = 0 Then Return Query("GGSale", Method, SessionSql, SessionKey())
        Return Query("GGSale", Method, SessionSql & " AND TransactionCode = @p2", m_SCashState.CompanyCode.Value, m_SCashState.InternalRef.Value, TransactionCode)
    End Function

    Private Shared Function RowType(ByVal Row As DataRow) As EOperation
        Return CType(CInt(GBConvert.FieldNumber(Row("OperationType"))), EOperation)
    End Function

    ''' <summary>
    ''' The amount of a transaction in the main currency and in the second one (SecondOK tells
    ''' whether there is one): with OnlySale (the default), the total of its sales (cancels deducted); otherwise
    ''' what remains to pay, its payments (and their differences) deducted. The vouchers of an
    ''' order are not due: they count once copied into the sale.
    ''' </summary>
    Public Function CalculateAmount(ByVal TransactionCode As Integer, ByVal MainCurrency As GData.GCurrency, ByVal SecondCurrency As GData.GCurrency, ByRef Amount As Double, ByRef SecondAmount As Double, Optional ByRef SecondOK As Boolean = False, Optional ByVal OnlySale As Boolean = True) As Boolean
        Dim rows As DataTable = TransactionRows(TransactionCode, "CalculateAmount")
        Amount = 0
        SecondAmount = 0
        SecondOK = False
        If rows Is Nothing Then Return False
        For Each row As DataRow In rows.Rows
            Dim type As EOperation = RowType(row)
            If IsPaymentOperation(type) Then
                If Not OnlySale Then Amount -= GBConvert.FieldNumber(row("Amount")) + GBConvert.FieldNumber(row("Difference"))
            ElseIf Not IsVoucherOperation(type) Then
                Amount += SaleAmount(type, GBConvert.FieldNumber(row("Amount")))
            End If
        Next
        Amount = MainCurrency.RoundCurrencyPrecision(Amount)
        If SecondCurrency IsNot Nothing Then SecondOK = MainCurrency.Convert(Amount, SecondCurrency, SecondAmount)
        Return True
    End Function

    ''' <summary>The session's sales (cancels deducted), payments and payment differences.</summary>
    Public Function CalculateBalance(ByRef Sale As Double, ByRef Payment As Double, ByRef Differences As Double) As Boolean
        Dim rows As DataTable = TransactionRows(0, "CalculateBalance")
        Sale = 0
        Payment = 0
        Differences = 0
        If rows Is Nothing Then Return False
        For Each row As DataRow In rows.Rows
            Dim type As EOperation = RowType(row)
            If IsPaymentOperation(type) Then
                Payment += GBConvert.FieldNumber(row("Amount"))
                Differences += GBConvert.FieldNumber(row("Difference"))
            Else
                Sale += SaleAmount(type, GBConvert.FieldNumber(row("Amount")))
            End If
        Next
        Return True
    End Function

    ''' <summary>The turnover of the session (its sales, cancels deducted), in the main currency and in the second one.</summary>
    Public Function CalculateTurnOver(ByVal MainCurrency As GData.GCurrency, ByVal SecondCurrency As GData.GCurrency, ByRef TurnOver As Double, ByRef SecondTurnOver As Double, ByRef SecondOK As Boolean) As Boolean
        Dim payment, differences As Double
        SecondOK = False
        SecondTurnOver = 0
        If Not CalculateBalance(TurnOver, payment, differences) Then Return False
        If SecondCurrency IsNot Nothing Then SecondOK = MainCurrency.Convert(TurnOver, SecondCurrency, SecondTurnOver)
        Return True
    End Function

    ''' <summary>The turnover of a session as the shared sale database holds it.</summary>
    Public Function CalculateTurnOverInSharedDb(ByVal CompanyCode As String, ByVal InternalRef As String) As Double
        Dim rows As DataTable = QueryShared("GGSale", "CalculateTurnOverInSharedDb", "SELECT OperationType, Amount FROM SOperation WHERE CompanyCode = @p0 AND SCashState_InternalRef = @p1", CompanyCode, InternalRef)
        Dim total As Double = 0
        If rows Is Nothing Then Return 0
        For Each row As DataRow In rows.Rows
            total += SaleAmount(RowType(row), GBConvert.FieldNumber(row("Amount")))
        Next
        Return total
    End Function

    ''' <summary>True when the ticket of the line belongs to the group of tickets a contract customer pays at term.</summary>
    Private Shared Function IsInGroup(ByVal TicketGroup As Dictionary(Of GTicketCodeUsage, GData.GTicket), ByVal Row As DataRow) As Boolean
        Dim company As String = GBString.ConvertFromSQL(Row("TicketCompanyCode"))
        Dim code As String = GBString.ConvertFromSQL(Row("TicketCode"))
        Dim usage As Integer = CInt(GBConvert.FieldNumber(Row("Usage")))
        Return TicketGroup.Keys.Any(Function(k) k.Code = code AndAlso k.Usage = usage AndAlso (k.CompanyCode = "" OrElse k.CompanyCode = company))
    End Function

    ''' <summary>
    ''' The amount of lines of a transaction (those that Include keeps), in the payment currency:
    ''' Due gets their total (cancels deducted), Released what remains once the payments of the
    ''' transaction made with PaymentTypeCode (all its payments when empty) are deducted.
    ''' </summary>
    Private Function CalculateDue(ByVal TransactionCode As Integer, ByVal MainCurrency As GData.GCurrency, ByVal PaymentCurrency As GData.GCurrency, ByVal Include As Func(Of DataRow, Boolean), ByVal PaymentTypeCode As String, ByRef Due As Double, ByRef Released As Double, ByVal Method As String) As Boolean
        Dim rows As DataTable = TransactionRows(TransactionCode, Method)
        Dim dueMain As Double = 0
        Dim paidMain As Double = 0
        Due = 0
        Released = 0
        If rows Is Nothing Then Return False
        For Each row As DataRow In rows.Rows
            Dim type As EOperation = RowType(row)
            If IsPaymentOperation(type) Then
                If PaymentTypeCode = "" OrElse GBString.ConvertFromSQL(row("PaymentTypeCode")) = PaymentTypeCode Then paidMain += GBConvert.FieldNumber(row("Amount")) + GBConvert.FieldNumber(row("Difference"))
            ElseIf Include(row) Then
                dueMain += SaleAmount(type, GBConvert.FieldNumber(row("Amount")))
            End If
        Next
        Dim releasedMain As Double = dueMain - paidMain
        If PaymentCurrency Is Nothing OrElse PaymentCurrency.Code.Value = MainCurrency.Code.Value Then
            Due = MainCurrency.RoundCurrencyPrecision(dueMain)
            Released = MainCurrency.RoundCurrencyPrecision(releasedMain)
            Return True
        End If
        If Not MainCurrency.Convert(dueMain, PaymentCurrency, Due) OrElse Not MainCurrency.Convert(releasedMain, PaymentCurrency, Released) Then Return Fail("GGSale", Method, "No exchange rate to the payment currency", PaymentCurrency.Code.Value)
        Due = PaymentCurrency.RoundCurrencyPrecision(Due)
        Released = PaymentCurrency.RoundCurrencyPrecision(Released)
        Return True
    End Function

    ''' <summary>The vouchers of a transaction: their amount, and what remains to pay of it.</summary>
    Public Function CalculateVoucher(ByVal TransactionCode As Integer, ByVal MainCurrency As GData.GCurrency, ByVal PaymentCurrency As GData.GCurrency, ByRef VoucherAmount As Double, ByRef ReleasedAmount As Double) As Boolean
        Return CalculateDue(TransactionCode, MainCurrency, PaymentCurrency, Function(row) IsVoucherOperation(RowType(row)), "", VoucherAmount, ReleasedAmount, "CalculateVoucher")
    End Function

    ''' <summary>
    ''' The vouchers of a transaction whose tickets the contract customer pays at term: their
    ''' amount, and what remains to pay of it with the term payment type.
    ''' </summary>
    Public Function CalculateTermVoucher(ByVal TicketGroup As Dictionary(Of GTicketCodeUsage, GData.GTicket), ByVal TransactionCode As Integer, ByVal MainCurrency As GData.GCurrency, ByVal PaymentCurrency As GData.GCurrency, ByRef DueAmount As Double, ByRef ReleasedAmount As Double) As Boolean
        Return CalculateDue(TransactionCode, MainCurrency, PaymentCurrency, Function(row) IsVoucherOperation(RowType(row)) AndAlso IsInGroup(TicketGroup, row), TermPaymentCode(), DueAmount, ReleasedAmount, "CalculateTermVoucher")
    End Function

    ''' <summary>
    ''' The sale lines of a transaction whose tickets the contract customer pays at term: their
    ''' amount, and what remains to pay of it with the term payment type.
    ''' </summary>
    Public Function CalculateTermAmount(ByVal TicketGroup As Dictionary(Of GTicketCodeUsage, GData.GTicket), ByVal TransactionCode As Integer, ByVal MainCurrency As GData.GCurrency, ByVal PaymentCurrency As GData.GCurrency, ByRef DueAmount As Double, ByRef ReleasedAmount As Double) As Boolean
        Return CalculateDue(TransactionCode, MainCurrency, PaymentCurrency, Function(row) IsSaleOperation(RowType(row)) AndAlso IsInGroup(TicketGroup, row), TermPaymentCode(), DueAmount, ReleasedAmount, "CalculateTermAmount")
    End Function

    Private Shared Function TermPaymentCode() As String
        Return New GData.GDGlobal().GD.GDConfig.TermPayment_Code.Value
    End Function

    ' ---- Changes of a transaction ----

    ''' <summary>
    ''' Sells the vouchers of the current transaction entered since its last sale line: each
    ''' becomes a new line of the sale type (a voucher cancel only when the cashier may cancel),
    ''' with its supports and extra information. SOperation (the screen's operation) gives the
    ''' transaction and the InternalRef to go on from, which it keeps.
    ''' </summary>
    Public Function CopyAllVoucherIntoSOperation(ByRef SOperation As GSOperation, ByVal CashierCanCancel As Boolean) As Boolean
        Dim rows As DataTable = TransactionRows(SOperation.TransactionCode, "CopyAllVoucherIntoSOperation")
        If rows Is Nothing Then Return False
        Dim vouchers As New List(Of GSOperation)
        For Each row As DataRow In rows.Rows
            Dim type As EOperation = RowType(row)
            If IsSaleOperation(type) Then vouchers.Clear()
            If IsVoucherOperation(type) AndAlso (CashierCanCancel OrElse Not IsCancelOperation(type)) Then
                Dim voucher As New GSOperation()
                voucher.Read(row)
                vouchers.Add(voucher)
            End If
        Next
        If vouchers.Count = 0 Then Return True
        Dim screen As GSOperation = SOperation
        Return Write(True, Function()
                               Dim newRefs As New Dictionary(Of Double, Double)
                               Dim nextRef As Double = screen.InternalRef
                               For Each voucher As GSOperation In vouchers
                                   Dim sale As New GSOperation()
                                   Dim fields As DataTable = Query("GGSale", "CopyAllVoucherIntoSOperation", SessionSql & " AND InternalRef = @p2", m_SCashState.CompanyCode.Value, m_SCashState.InternalRef.Value, voucher.InternalRef)
                                   If fields Is Nothing OrElse fields.Rows.Count = 0 Then Return False
                                   sale.Read(fields.Rows(0))
                                   nextRef += 1
                                   newRefs(voucher.InternalRef) = nextRef
                                   sale.InternalRef = nextRef
                                   sale.OperationType = VoucherToSaleOperation(voucher.OperationType)
                                   sale.OperationDate.SetDateNull()
                                   If sale.MainInternalRef <> 0 AndAlso newRefs.ContainsKey(sale.MainInternalRef) Then sale.MainInternalRef = newRefs(sale.MainInternalRef)
                                   If sale.CautionInternalRef <> 0 AndAlso newRefs.ContainsKey(sale.CautionInternalRef) Then sale.CautionInternalRef = newRefs(sale.CautionInternalRef)
                                   If Not sale.AddNew(False) Then Return False
                                   Dim support As GSSaleSupport = Nothing
                                   If voucher.FindFirstSSaleSupport(support) Then
                                       Do
                                           If Not sale.AddNewSSaleSupport(support, False) Then Return False
                                           support = Nothing
                                       Loop While voucher.FindNextSSaleSupport(support)
                                   End If
                                   Dim infos As New List(Of GSSaleMoreInfo)
                                   If Not voucher.FindAllSSaleMoreInfos(infos) Then Return False
                                   For Each info As GSSaleMoreInfo In infos
                                       If Not sale.AddNewSSaleMoreInfo(info, False) Then Return False
                                   Next
                               Next
                               screen.InternalRef = nextRef
                               Return True
                           End Function)
    End Function

    ''' <summary>
    ''' Removes the operations of a transaction (not the line that starts it) with everything kept
    ''' under their keys; Number gets how many operations went.
    ''' </summary>
    Public Function DeleteTransaction(ByVal TransactionCode As Integer, ByRef Number As Short, ByVal GCommit As Boolean) As Boolean
        Dim rows As DataTable = Query("GGSale", "DeleteTransaction", "SELECT * FROM SOperation WHERE CompanyCode = @p0 AND SCashState_InternalRef = @p1 AND TransactionCode = @p2 AND OperationType <> @p3 ORDER BY InternalRef", m_SCashState.CompanyCode.Value, m_SCashState.InternalRef.Value, TransactionCode, CInt(EOperation.EOPStar))
        If rows Is Nothing Then Return False
        Dim total As Short = 0
        Dim ok As Boolean = Write(GCommit, Function()
                                               For Each row As DataRow In rows.Rows
                                                   Dim operation As New GSOperation()
                                                   Dim operations, supports As Short
                                                   operation.Read(row)
                                                   If Not operation.DeleteWithInfos(operations, supports, False) Then Return False
                                                   total += operations
                                               Next
                                               Return True
                                           End Function)
        If ok Then Number = total
        Return ok
    End Function

    ''' <summary>
    ''' Moves a transaction to another contract customer, voucher and, when given, price group:
    ''' its lines take the new codes, the prices of the new group and the label of the
    ''' transaction is made again. With a new price group, its single payment (a term payment)
    ''' follows the new total, and unless KeepPermissionData the access-control permissions stored
    ''' on its lines (UPID, OITID), sold at the old prices, are dropped.
    ''' </summary>
    Public Function ChangeContractCustomer(ByVal TransactionCode As Integer, ByVal ContractCustomerCode As GBString, ByVal Voucher As GBString, ByVal PriceGroupCode As GBString, ByVal Folder As Boolean, ByVal AdjustmentMode As Boolean, ByVal KeepPermissionData As Boolean) As Boolean
        Dim gd As GData.GGData = New GData.GDGlobal().GD
        Dim rows As DataTable = TransactionRows(TransactionCode, "ChangeContractCustomer")
        If rows Is Nothing Then Return False
        Dim customer As GData.GContractCustomer = Nothing
        If ContractCustomerCode.Value <> "" Then
            customer = New GData.GContractCustomer()
            If Not gd.FindContractCustomer(m_SCashState.CompanyCode, ContractCustomerCode, customer) Then Return Fail("GGSale", "ChangeContractCustomer", gd.Error.message.Message, ContractCustomerCode.Value)
        End If
        Dim newPrices As Boolean = PriceGroupCode.Value <> ""
        Return Write(True, Function()
                               Dim operations As New List(Of GSOperation)
                               For Each row As DataRow In rows.Rows
                                   Dim operation As New GSOperation()
                                   operation.Read(row)
                                   operations.Add(operation)
                               Next
                               Dim total As Double = 0
                               For Each operation As GSOperation In operations
                                   If ContractCustomerCode.Value <> "" Then operation.ContractCustomerCode.Value = ContractCustomerCode.Value
                                   operation.Voucher.Value = Voucher.Value
                                   If newPrices AndAlso (IsSaleOperation(operation.OperationType) OrElse IsVoucherOperation(operation.OperationType)) Then
                                       If Not Reprice(gd, operation, PriceGroupCode) Then Return False
                                       If Not KeepPermissionData Then
                                           For Each code As String In {"UPID", "OITID"}
                                               Dim info As GSSaleMoreInfo = Nothing
                                               Do While operation.FindSSaleMoreInfo(code, 0, info)
                                                   If Not operation.DeleteSSaleMoreInfo(info, False) Then Return False
                                               Loop
                                           Next
                                       End If
                                   End If
                                   If Not IsPaymentOperation(operation.OperationType) AndAlso operation.OperationType <> EOperation.EOPStar Then total += SaleAmount(operation.OperationType, operation.Amount.Value)
                               Next
                               For Each operation As GSOperation In operations
                                   If operation.OperationType = EOperation.EOPStar Then
                                       operation.MakeTransactionLabel(Folder, AdjustmentMode, customer, Voucher, Nothing, Nothing, Nothing, Nothing)
                                       operation.Amount.Value = total
                                       operation.Amountlabel.Value = If(total = 0, "", gd.MainCurrency.FormatCurr(total))
                                   ElseIf newPrices AndAlso operation.OperationType = EOperation.EOPPayment Then
                                       operation.Amount.Value = total
                                       operation.CurrencyAmount.Value = total
                                       operation.CurrencyCode.Value = gd.MainCurrency.Code.Value
                                       operation.Difference.Value = 0
                                       operation.Amountlabel.Value = gd.MainCurrency.FormatCurr(total)
                                   End If
                                   If Not operation.Update(False) Then Return False
                               Next
                               Return True
                           End Function)
    End Function

    ''' <summary>Prices a ticket line in another price group, at its start of validity.</summary>
    Private Function Reprice(ByVal gd As GData.GGData, ByVal Operation As GSOperation, ByVal PriceGroupCode As GBString) As Boolean
        Dim group As New GData.GPriceGroup()
        Dim ticket As New GData.GTicket()
        Dim price As New GBDouble()
        If Not gd.FindPriceGroup(Operation.TicketCompanyCode, PriceGroupCode, group) OrElse Not gd.FindTicketWithoutKeyInPG(PriceGroupCode, Operation.TicketCompanyCode, Operation.TicketCode, Operation.Usage, ticket) Then Return Fail("GGSale", "ChangeContractCustomer", gd.Error.message.Message, Operation.TicketCode.Value)
        Dim priceDate As New GBDate(If(Operation.StartValidityDate.DateIsNull, Operation.OperationDate.Value, Operation.StartValidityDate.Value))
        If Not group.FindPriceWithDate(ticket, Operation.Usage, gd.MainCurrency.Code, priceDate, price) Then Return Fail("GGSale", "ChangeContractCustomer", "No price in the price group", PriceGroupCode.Value & " " & Operation.TicketCode.Value)
        Operation.PriceGroupCode.Value = PriceGroupCode.Value
        Operation.TicketPrice.Value = price.Value
        Operation.CurrencyTicketPrice.Value = price.Value
        Operation.Amount.Value = price.Value * Operation.Quantity
        Operation.CurrencyAmount.Value = Operation.Amount.Value
        Operation.CurrencyCode.Value = gd.MainCurrency.Code.Value
        Operation.Amountlabel.Value = gd.MainCurrency.FormatCurr(If(IsCancelOperation(Operation.OperationType), -Operation.Amount.Value, Operation.Amount.Value))
        Return True
    End Function

    ''' <summary>
    ''' Sets the values a receipt of a transaction prints (the GD *ToEdit values): the session, the
    ''' date of the transaction, its contract customer, voucher and price group, the number of
    ''' tickets sold and its total.
    ''' </summary>
    Public Function PreparePrintingReceipt(ByVal TransactionCode As Integer) As Boolean
        Dim gd As GData.GGData = New GData.GDGlobal().GD
        Dim rows As DataTable = TransactionRows(TransactionCode, "PreparePrintingReceipt")
        If rows Is Nothing Then Return False
        gd.CompanyToEdit.Value = m_SCashState.CompanyCode.Value
        gd.UserToEdit.Value = m_SCashState.UserCode.Value
        gd.CashDeskToEdit.Value = m_SCashState.CashDeskCode.Value
        gd.CashDeskModelToEdit.Value = m_SCashState.CashDeskModelCode.Value
        gd.AccountingDateToEdit.Value = m_SCashState.AccountingDate.Value
        gd.NumTicketToEdit = TransactionCode
        gd.QuantitySaleToEdit = 0
        gd.PriceToEdit = 0
        gd.PriceGroupToEdit.Value = ""
        For Each row As DataRow In rows.Rows
            Dim operation As New GSOperation()
            operation.Read(row)
            If operation.OperationType = EOperation.EOPStar Then
                gd.OperationDateToEdit = operation.OperationDate.Value
                gd.ContractCustomerToEdit.Value = operation.ContractCustomerCode.Value
                gd.VoucherToEdit.Value = operation.Voucher.Value
            ElseIf Not IsPaymentOperation(operation.OperationType) Then
                gd.PriceToEdit += SaleAmount(operation.OperationType, operation.Amount.Value)
                If IsMainOperation(operation.OperationType) Then
                    gd.QuantitySaleToEdit += If(IsCancelOperation(operation.OperationType), -operation.Quantity, operation.Quantity)
                    If gd.PriceGroupToEdit.Value = "" Then gd.PriceGroupToEdit.Value = operation.PriceGroupCode.Value
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>Removes the papers of a kind that the session used.</summary>
    Public Function DeleteAllSStock(ByVal PaperCompanyCode As GBString, ByVal PaperCode As GBString, ByVal GCommit As Boolean) As Boolean
        Return Write(GCommit, Function() Execute("GGSale", "DeleteAllSStock", "DELETE FROM SStock WHERE PaperCompanyCode = @p0 AND PaperCode = @p1", PaperCompanyCode.Value, PaperCode.Value))
    End Function

    ''' <summary>Removes the papers of a kind that the session received.</summary>
    Public Function DeleteAllSPaperManagement(ByVal PaperCompanyCode As GBString, ByVal PaperCode As GBString, ByVal GCommit As Boolean) As Boolean
        Return Write(GCommit, Function() Execute("GGSale", "DeleteAllSPaperManagement", "DELETE FROM SPaperManagement WHERE PaperCompanyCode = @p0 AND PaperCode = @p1", PaperCompanyCode.Value, PaperCode.Value))
    End Function

    ' ---- Searches of the sale screen: SearchResult gives the InternalRef of the operations found ----

    Private Function Search(ByVal Method As String, ByVal Where As String, ByRef SearchResult As DAO.Recordset, ByRef SearchNbr As Integer, ByVal ParamArray Values() As Object) As Boolean
        Dim all As New List(Of Object)(SessionKey())
        all.AddRange(Values)
        Return RecordsetOfOperations(Query("GGSale", Method, "SELECT DISTINCT SO.InternalRef FROM SOperation AS SO " & Where.Replace("@SESSION", "SO.CompanyCode = @p0 AND SO.SCashState_InternalRef = @p1"), all.ToArray()), SearchResult, SearchNbr)
    End Function

    ''' <summary>The lines of a client.</summary>
    Public Function FindSOperationWithClient(ByVal ClientCompanyCode As GBString, ByVal ClientCode As GBString, ByRef SearchResult As DAO.Recordset, ByRef SearchNbr As Integer) As Boolean
        Return Search("FindSOperationWithClient", "WHERE @SESSION AND SO.ClientCompanyCode = @p2 AND SO.ClientCode = @p3", SearchResult, SearchNbr, ClientCompanyCode.Value, ClientCode.Value)
    End Function

    ''' <summary>The transaction starts and lines of a contract customer and of a voucher (an empty code leaves it out).</summary>
    Public Function FindSOperationWithCustomerVoucher(ByVal ContractCustomerCode As GBString, ByVal Voucher As GBString, ByRef SearchResult As DAO.Recordset, ByRef SearchNbr As Integer) As Boolean
        Return Search("FindSOperationWithCustomerVoucher", "WHERE @SESSION AND (@p2 = '' OR SO.ContractCustomerCode = @p2) AND (@p3 = '' OR SO.Voucher = @p3) AND SO.OperationType IN (@p4, @p5, @p6, @p7, @p8)", SearchResult, SearchNbr, ContractCustomerCode.Value, Voucher.Value, CInt(EOperation.EOPStar), CInt(EOperation.EOPSale), CInt(EOperation.EOPAutomaticReturn), CInt(EOperation.EOPCancellation), CInt(EOperation.EOPAutomaticReturnCancellation))
    End Function

    ''' <summary>The ticket lines (sales, vouchers and their links) that printed the control number Num.</summary>
    Public Function FindSOperationWithNumControlTicket(ByVal Num As Integer, ByRef SearchResult As DAO.Recordset, ByRef SearchNbr As Integer) As Boolean
        Return Search("FindSOperationWithNumControlTicket", "WHERE @SESSION AND SO.NumControlTicket <= @p2 AND SO.NumControlTicket + ABS(SO.Quantity) > @p2 AND SO.OperationType IN (@p3, @p4, @p5, @p6)", SearchResult, SearchNbr, Num, CInt(EOperation.EOPSale), CInt(EOperation.EOPAutomaticReturn), CInt(EOperation.EOPSaleNotCounted), CInt(EOperation.EOPAutomaticReturnNotCounted))
    End Function

    ''' <summary>The ticket lines (sales, vouchers and their links) that printed the ticket number Num.</summary>
    Public Function FindSOperationWithNumTicket(ByVal Num As Integer, ByRef SearchResult As DAO.Recordset, ByRef SearchNbr As Integer) As Boolean
        Return Search("FindSOperationWithNumTicket", "WHERE @SESSION AND SO.NumFirstTicket > 0 AND SO.NumFirstTicket <= @p2 AND SO.NumFirstTicket + ABS(SO.Quantity) > @p2 AND SO.OperationType IN (@p3, @p4, @p5, @p6)", SearchResult, SearchNbr, Num, CInt(EOperation.EOPSale), CInt(EOperation.EOPAutomaticReturn), CInt(EOperation.EOPSaleNotCounted), CInt(EOperation.EOPAutomaticReturnNotCounted))
    End Function

    ''' <summary>The lines that hold the value Info of the extra information Code (an empty value: any).</summary>
    Public Function FindSSaleMoreInfoWithInfo(ByVal Code As GBString, ByVal Info As GBString, ByRef SearchResult As DAO.Recordset, ByRef SearchNbr As Integer) As Boolean
        Return Search("FindSSaleMoreInfoWithInfo", "INNER JOIN SSaleMoreInfo AS MI ON MI.SCashState_InternalRef = SO.SCashState_InternalRef AND MI.SOperation_InternalRef = SO.InternalRef WHERE @SESSION AND MI.Code = @p2 AND (@p3 = '' OR MI.Info = @p3)", SearchResult, SearchNbr, Code.Value, Info.Value)
    End Function

    ''' <summary>
    ''' The payments of a payment type (empty: any), of an amount (Nothing: any) and holding the
    ''' value of an extra information (empty code or value: any).
    ''' </summary>
    Public Function FindSPaymentMoreInfoWithInfo(ByVal PaymentTypeCode As GBString, ByVal Amount As GBDouble, ByVal Code As GBString, ByVal Info As GBString, ByRef SearchResult As DAO.Recordset, ByRef SearchNbr As Integer) As Boolean
        Dim where As String = "WHERE @SESSION AND SO.OperationType IN (@p2, @p3) AND (@p4 = '' OR SO.PaymentTypeCode = @p4)"
        Dim values As New List(Of Object) From {CInt(EOperation.EOPPayment), CInt(EOperation.EOPChange), PaymentTypeCode.Value}
        If Amount IsNot Nothing Then
            where &= " AND (ABS(SO.CurrencyAmount - @p5) < 0.005 OR ABS(SO.Amount - @p5) < 0.005)"
            values.Add(Amount.Value)
        End If
        If Code.Value <> "" Then
            where &= " AND EXISTS (SELECT * FROM SPaymentMoreInfo AS PMI WHERE PMI.SCashState_InternalRef = SO.SCashState_InternalRef AND PMI.SOperation_InternalRef = SO.InternalRef AND PMI.Code = @p" & (values.Count + 2) & " AND (@p" & (values.Count + 3) & " = '' OR PMI.Info = @p" & (values.Count + 3) & "))"
            values.Add(Code.Value)
            values.Add(Info.Value)
        End If
        Return Search("FindSPaymentMoreInfoWithInfo", where, SearchResult, SearchNbr, values.ToArray())
    End Function

    ''' <summary>The support of the ticket that got the access-control permission UPID.</summary>
    Public Function FindSSaleSupportFromUPID(ByVal UPID As String, ByRef SSaleSupport As GSSaleSupport) As Boolean
        Dim rows As DataTable = Query("GGSale", "FindSSaleSupportFromUPID", "SELECT * FROM SSaleMoreInfo WHERE SCashState_InternalRef = @p0 AND Code = 'UPID' AND Info = @p1", m_SCashState.InternalRef.Value, UPID)
        If rows Is Nothing OrElse rows.Rows.Count = 0 Then Return False
        Dim info As New GSSaleMoreInfo()
        info.Read(rows.Rows(0))
        Dim operation As GSOperation = Nothing
        Return FindSOperation(info.SOperation_InternalRef, operation) AndAlso operation.FindSSaleSupport(info.NumOrder, SSaleSupport)
    End Function

    ' ---- Extra information in use ----

    Private m_EditingMoreInfos As Dictionary(Of String, Double)

    ''' <summary>
    ''' Begins the edit of extra information: an entry removed and stored again before
    ''' StopEditingSSaleMoreInfos keeps its InternalRef.
    ''' </summary>
    Public Sub StartEditingSSaleMoreInfos()
        m_EditingMoreInfos = New Dictionary(Of String, Double)
    End Sub

    Public Sub StopEditingSSaleMoreInfos()
        m_EditingMoreInfos = Nothing
    End Sub

    Private Shared Function EditKey(ByVal Info As GSSaleMoreInfo) As String
        Return Info.SCashState_InternalRef.Value & "|" & Info.SOperation_InternalRef & "|" & Info.Code.Value & "|" & Info.NumOrder
    End Function

    Friend Sub KeepEditedMoreInfoRef(ByVal Info As GSSaleMoreInfo)
        If m_EditingMoreInfos IsNot Nothing Then m_EditingMoreInfos(EditKey(Info)) = Info.InternalRef
    End Sub

    Friend Function TakeEditedMoreInfoRef(ByVal Info As GSSaleMoreInfo) As Double
        Dim ref As Double = 0
        If m_EditingMoreInfos IsNot Nothing AndAlso m_EditingMoreInfos.TryGetValue(EditKey(Info), ref) Then m_EditingMoreInfos.Remove(EditKey(Info))
        Return ref
    End Function

    ''' <summary>
    ''' Checks in the shared sale database whether another ticket (of any till) already holds the
    ''' value Info of the extra information: InUse tells. False, with Error set, when the shared
    ''' database can't be reached.
    ''' </summary>
    Public Function DoIsInUseChecking(ByVal SOperation As GSOperation, ByVal MoreInfo As GData.GMoreInfo, ByVal NumOrder As Short, ByVal Info As GBString, ByRef InUse As Boolean) As Boolean
        InUse = False
        Dim rows As DataTable = QueryShared("GGSale", "DoIsInUseChecking", "SELECT SCashState_InternalRef, SOperation_InternalRef, NumOrder, Quantity FROM SSaleMoreInfo WHERE CompanyCode = @p0 AND Code = @p1 AND Info = @p2", MoreInfo.CompanyCode.Value, MoreInfo.Code.Value, Info.Value)
        If rows Is Nothing Then Return False
        For Each row As DataRow In rows.Rows
            Dim sameTicket As Boolean = GBString.ConvertFromSQL(row("SCashState_InternalRef")) = m_SCashState.InternalRef.Value AndAlso GBConvert.FieldNumber(row("SOperation_InternalRef")) = SOperation.InternalRef AndAlso GBConvert.FieldNumber(row("NumOrder")) <= NumOrder AndAlso GBConvert.FieldNumber(row("NumOrder")) + Math.Max(GBConvert.FieldNumber(row("Quantity")), 1) > NumOrder
            If Not sameTicket Then
                InUse = True
                Exit For
            End If
        Next
        Return True
    End Function

    ' ---- Shared sale database ----

    ''' <summary>
    ''' The sessions of the other cash desks of a company (all but CashDeskCode, the one whose own
    ''' till keeps its sessions) that the shared sale database holds.
    ''' </summary>
    Public Function FindCashStatesInSharedDb(ByVal CompanyCode As String, ByVal CashDeskCode As String) As List(Of GSCashState)
        Dim result As New List(Of GSCashState)
        Dim rows As DataTable = QueryShared("GGSale", "FindCashStatesInSharedDb", "SELECT * FROM SCashState WHERE CompanyCode = @p0 AND CashDeskCode <> @p1 ORDER BY InternalRef", CompanyCode, CashDeskCode)
        If rows Is Nothing Then Return result
        For Each row As DataRow In rows.Rows
            Dim state As New GSCashState()
            state.Read(row)
            result.Add(state)
        Next
        Return result
    End Function

    ''' <summary>Empties the shared sale database (a new season).</summary>
    Public Function ResetSharedDB(ByVal GCommit As Boolean) As Boolean
        Return ResetShared("", "", GCommit)
    End Function

    ''' <summary>Removes from the shared sale database the sessions of a cash desk.</summary>
    Public Function ResetSharedDBForCashDesk(ByVal CompanyCode As String, ByVal CashDeskCode As String, ByVal GCommit As Boolean) As Boolean
        Return ResetShared(CompanyCode, CashDeskCode, GCommit)
    End Function

    Private Function ResetShared(ByVal CompanyCode As String, ByVal CashDeskCode As String, ByVal GCommit As Boolean) As Boolean
        If m_Shared Is Nothing Then Return Fail("GGSale", "ResetSharedDB", "The shared sale database is not connected", DSN)
        Dim sessions As String = "SELECT InternalRef FROM SCashState WHERE (@p0 = '' OR CompanyCode = @p0) AND (@p1 = '' OR CashDeskCode = @p1)"
        If GCommit AndAlso Not m_Shared.BeginTransaction() Then Return Fail("GGSale", "ResetSharedDB", "Cannot start a transaction", DSN)
        Dim ok As Boolean = m_Shared.ExecuteQuery("DELETE FROM SSaleMoreInfo WHERE SCashState_InternalRef IN (" & sessions & ")", CompanyCode, CashDeskCode) AndAlso
            m_Shared.ExecuteQuery("DELETE FROM SOperation WHERE SCashState_InternalRef IN (" & sessions & ")", CompanyCode, CashDeskCode) AndAlso
            m_Shared.ExecuteQuery("DELETE FROM SCashState WHERE (@p0 = '' OR CompanyCode = @p0) AND (@p1 = '' OR CashDeskCode = @p1)", CompanyCode, CashDeskCode)
        If GCommit Then m_Shared.EndTransaction(ok)
        If Not ok Then Return Fail("GGSale", "ResetSharedDB", "Cannot empty the shared sale database", DSN)
        Return True
    End Function

    ' ---- Files of operations (the auto-print files) ----


    Private Shared Function FormatValue(ByVal Value As Object, ByVal Culture As Globalization.CultureInfo) As String
        If Value Is Nothing OrElse TypeOf Value Is DBNull Then Return ""
        If TypeOf Value Is Date Then Return CDate(Value).ToString("G", Culture)
        If TypeOf Value Is Double Then Return CDbl(Value).ToString(Culture)
        If TypeOf Value Is Boolean Then Return If(CBool(Value), "1", "0")
        Return CStr(Value)
    End Function

    Private Shared Function CultureOf(ByVal Culture As String) As Globalization.CultureInfo
        Try
            Return Globalization.CultureInfo.GetCultureInfo(If(Culture = "", "fr-FR", Culture))
        Catch ex As Globalization.CultureNotFoundException
            Return Globalization.CultureInfo.InvariantCulture
        End Try
    End Function

    ''' <summary>Writes an operation as the section Section of an INI file, its numbers and dates in Culture.</summary>
    Public Function WriteSOperationToFile(ByVal FileName As String, ByVal Section As String, ByVal SOperation As GSOperation, ByVal Culture As String) As Boolean
        Dim file As New GConfig()
        Dim cultureInfo As Globalization.CultureInfo = CultureOf(Culture)
        Dim values() As Object = SOperation.Values()
        file.Init(FileName)
        For i As Integer = 0 To GSOperation.Columns.Length - 1
            If Not file.WriteString(Section, GSOperation.Columns(i), FormatValue(values(i), cultureInfo)) Then Return Fail("GGSale", "WriteSOperationToFile", "Cannot write the file", FileName)
        Next
        Return True
    End Function

    ''' <summary>Writes an extra information as the section Section of an INI file.</summary>
    Public Function WriteMoreInfoToFile(ByVal FileName As String, ByVal Section As String, ByVal SSaleMoreInfo As GSSaleMoreInfo, ByVal Culture As String) As Boolean
        Dim file As New GConfig()
        Dim cultureInfo As Globalization.CultureInfo = CultureOf(Culture)
        Dim values() As Object = SSaleMoreInfo.Values()
        file.Init(FileName)
        For i As Integer = 0 To MoreInfoColumns.Length - 1
            If Not file.WriteString(Section, MoreInfoColumns(i), FormatValue(values(i), cultureInfo)) Then Return Fail("GGSale", "WriteMoreInfoToFile", "Cannot write the file", FileName)
        Next
        Return True
    End Function

    Private Shared ReadOnly MoreInfoColumns() As String = {"CompanyCode", "SCashState_InternalRef", "SOperation_InternalRef", "InternalRef", "Code", "NumOrder", "Quantity", "Info", "Store"}

    ''' <summary>The keys and values of a section; Nothing when the file has no such section.</summary>
    Private Shared Function SectionValues(ByVal File As GConfig, ByVal Section As String) As Dictionary(Of String, String)
        Dim size As Short
        Dim keys() As String = Nothing
        Dim values() As String = Nothing
        If Not File.ReadSection(Section, size, keys, values) Then Return Nothing
        Dim result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For i As Integer = 0 To size - 1
            result(keys(i)) = values(i)
        Next
        Return result
    End Function

    ''' <summary>Builds a row of the table's columns from the values of a section (the others stay unset).</summary>
    Private Shared Function RowOf(ByVal Columns() As String, ByVal Values As Dictionary(Of String, String), ByVal Template As Object(), ByVal Culture As Globalization.CultureInfo) As DataRow
        Dim table As New DataTable()
        For Each column As String In Columns
            table.Columns.Add(column, GetType(Object))
        Next
        Dim row As DataRow = table.NewRow()
        For i As Integer = 0 To Columns.Length - 1
            Dim text As String = Nothing
            Dim current As Object = Template(i)
            If Not Values.TryGetValue(Columns(i), text) Then
                row(i) = If(current, DBNull.Value)
            ElseIf text = "" AndAlso Not TypeOf current Is String Then
                row(i) = DBNull.Value
            ElseIf TypeOf current Is Double OrElse TypeOf current Is Integer Then
                row(i) = Double.Parse(text, Culture)
            ElseIf TypeOf current Is Boolean Then
                row(i) = text = "1" OrElse text.Equals("True", StringComparison.OrdinalIgnoreCase)
            ElseIf TypeOf current Is Date OrElse TypeOf current Is DBNull Then
                row(i) = Date.Parse(text, Culture)
            Else
                row(i) = text
            End If
        Next
        Return row
    End Function

    ''' <summary>Reads an operation from the section Section of a file (numbers and dates in Culture); the fields the section lacks are kept.</summary>
    Public Function ReadSOperationFromFile(ByVal File As GConfig, ByVal Section As String, ByRef SOperation As GSOperation, ByVal Culture As String) As Boolean
        Dim values As Dictionary(Of String, String) = SectionValues(File, Section)
        If values Is Nothing Then Return False
        If SOperation Is Nothing Then SOperation = New GSOperation()
        Try
            SOperation.Read(RowOf(GSOperation.Columns, values, SOperation.Values(), CultureOf(Culture)))
        Catch ex As FormatException
            Return Fail("GGSale", "ReadSOperationFromFile", ex.Message, Section)
        End Try
        Return True
    End Function

    ''' <summary>Reads an extra information from the section Section of a file.</summary>
    Public Function ReadMoreInfoFromFile(ByVal File As GConfig, ByVal Section As String, ByRef SSaleMoreInfo As GSSaleMoreInfo, ByVal Culture As String) As Boolean
        Dim values As Dictionary(Of String, String) = SectionValues(File, Section)
        If values Is Nothing Then Return False
        If SSaleMoreInfo Is Nothing Then SSaleMoreInfo = New GSSaleMoreInfo()
        Try
            SSaleMoreInfo.Read(RowOf(MoreInfoColumns, values, SSaleMoreInfo.Values(), CultureOf(Culture)))
        Catch ex As FormatException
            Return Fail("GGSale", "ReadMoreInfoFromFile", ex.Message, Section)
        End Try
        Return True
    End Function
End Class
