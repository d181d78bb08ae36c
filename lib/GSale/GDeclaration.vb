Public Module GDeclaration
    ''' <summary>
    ''' The sale engine under its bare name GSL, for the code that imports the GSale namespace or
    ''' this module.
    ''' </summary>
    Public ReadOnly Property GSL() As GGSale
        Get
            Return New GSLGlobal().GSL
        End Get
    End Property

    ''' <summary>
    ''' The type of a sale operation (column OperationType of SOperation), which is also the mode
    ''' of the sale screen. The ticket lines come in four kinds, each with the type of its link
    ''' lines (link tickets and deposits, which point to their main line): sale 0 (link 7),
    ''' voucher of a contract customer 4 (link 10), cancel 8 (link 9), voucher cancel 11 (link
    ''' 12). A cancel keeps a positive amount. 2 is a payment, 3 the change given back (a negative
    ''' payment), 6 the line that starts each transaction, 13 a cash line without ticket (the credit
    ''' line of a ski-time ticket given back), counted neither as a sale nor as a payment. The other
    ''' names of a value are the names the callers give it.
    ''' </summary>
    Public Enum EOperation
        EOPSale = 0
        ''' <summary>No operation chosen: the screen is on the sale.</summary>
        DNone = 1
        EOPPayment = 2
        EOPChange = 3
        EOPAutomaticReturn = 4
        EOPStar = 6
        EOPSaleNotCounted = 7
        EOPCancellation = 8
        EOPCancellationNotCounted = 9
        EOPAutomaticReturnNotCounted = 10
        EOPAutomaticReturnCancellation = 11
        EOPAutomaticReturnCancellationNotCounted = 12
        EOPCashPu = 13
        ''' <summary>Operations of the card, booking and analysis systems that this till never writes.</summary>
        EOperationWithdrawal = 14
        EOperationStockFlashTicket = 15
        EOperationMemberExtension = 16
        SaleNoReservation = 17
        CancelSaleNoReservation = 18
        CancelReservation = 19
        ReactivateCancelSale = 20
        ESODeposit = 21
        ESOUseSale = 22
        ESORejectSale = 23
        ESOSubscriptionSale = 24
        ESORentalSale = 25
        ESOPackageExchangeSale = 26
        ESOMoneyExchange = 27
        ESOPaperTicket = 28
        ESOSaleForFree = 29
        ESOCheckOut = 30
        ''' <summary>A transfer of evidence, after which the till takes only negative payments.</summary>
        EOTransfertEvidence = 31

        ' Sale (0).
        EONone = EOPSale
        EONothing = EOPSale
        None = EOPSale
        eNoSale = EOPSale
        EOSale = EOPSale
        ESale = EOPSale
        SSale = EOPSale
        Sale = EOPSale
        Vente = EOPSale
        EOTicket = EOPSale
        EOEntry = EOPSale
        EOGratuity = EOPSale
        DBooking = EOPSale
        EOTTicketSale = EOPSale
        EOPSaleTicket = EOPSale
        EOperationNormalSale = EOPSale
        EOperationTemposkiDebit = EOPSale
        ' Payment (2).
        EOPayment = EOPPayment
        EORepaymentSoldeCB = EOPPayment
        EORevaluation = EOPPayment
        EORePay = EOPPayment
        DParing = EOPPayment
        Payment = EOPPayment
        Cash = EOPPayment
        EOTCash = EOPPayment
        SRecharge = EOPPayment
        EOperationPayment = EOPPayment
        EOperationPaymentNoDeposit = EOPPayment
        ' Change given back, refund (3).
        EORePayment = EOPChange
        EORefund = EOPChange
        DRefund = EOPChange
        Repayment = EOPChange
        DepositPayment = EOPChange
        CreditNote = EOPChange
        EOTPayment = EOPChange
        EOPReturn = EOPChange
        EOperationRefund = EOPChange
        EOperationCancelPayment = EOPChange
        ' Voucher of a contract customer, order entry (4).
        EOReturn = EOPAutomaticReturn
        EReturn = EOPAutomaticReturn
        EOOrder = EOPAutomaticReturn
        Order = EOPAutomaticReturn
        SaleVoucher = EOPAutomaticReturn
        DVoucher = EOPAutomaticReturn
        EODuplicata = EOPAutomaticReturn
        EOFree = EOPAutomaticReturn
        EOperationSale = EOPAutomaticReturn
        ' Start of a transaction (6).
        EOBill = EOPStar
        VenteInit = EOPStar
        Reservation = EOPStar
        EOReservation = EOPStar
        EOStart = EOPStar
        EOStopCashDesk = EOPStar
        EInvoice = EOPStar
        DAdjustment = EOPStar
        ESFreetimeInit = EOPStar
        EOPBalanceTicketSale = EOPStar
        EOTOrderBookDeposit = EOPStar
        EOperationCreditTemposki = EOPStar
        EOperationPayOnAccount = EOPStar
        ESOTransaction = EOPStar
        ' Link of a sale: link ticket or deposit (7).
        EODeposit = EOPSaleNotCounted
        Deposit = EOPSaleNotCounted
        DepositSale = EOPSaleNotCounted
        SDeposit = EOPSaleNotCounted
        DBookingLinkTicket = EOPSaleNotCounted
        EOTDistributeDeposit = EOPSaleNotCounted
        ESFreetime = EOPSaleNotCounted
        EOperationDeposit = EOPSaleNotCounted
        EOperationVariableSale = EOPSaleNotCounted
        ' Cancel (8).
        EOCancel = EOPCancellation
        ECancel = EOPCancellation
        EOPCancel = EOPCancellation
        EOCancelSale = EOPCancellation
        EOAdjCancel = EOPCancellation
        EOAnnulation = EOPCancellation
        EOAppointment = EOPCancellation
        EOForcedEntry = EOPCancellation
        Credit_Magcard = EOPCancellation
        SaleStock = EOPCancellation
        DCancel = EOPCancellation
        EOTCancelBookingDeposit = EOPCancellation
        EOperationCancelSale = EOPCancellation
        ' Link of a cancel (9).
        EOCancellation = EOPCancellationNotCounted
        EOVoucherFromStock = EOPCancellationNotCounted
        DCancelLinkTicket = EOPCancellationNotCounted
        EOTCancelDistributeDeposit = EOPCancellationNotCounted
        ' Link of a voucher (10).
        EODepositOrder = EOPAutomaticReturnNotCounted
        EOAdvance = EOPAutomaticReturnNotCounted
        DepositVoucher = EOPAutomaticReturnNotCounted
        RepayVoucher = EOPAutomaticReturnNotCounted
        DVoucherLinkTicket = EOPAutomaticReturnNotCounted
        EOperationLinkTicketSale = EOPAutomaticReturnNotCounted
        ' Voucher cancel (11).
        EOUsageOrder = EOPAutomaticReturnCancellation
        EOAdjFree = EOPAutomaticReturnCancellation
        EODirectRepayment = EOPAutomaticReturnCancellation
        Credit_Ticket = EOPAutomaticReturnCancellation
        CreditDispatch = EOPAutomaticReturnCancellation
        DCancelVoucher = EOPAutomaticReturnCancellation
        ' Link of a voucher cancel (12).
        EOVoucher = EOPAutomaticReturnCancellationNotCounted
        DCancelVoucherLinkTicket = EOPAutomaticReturnCancellationNotCounted
        ' Cash line without ticket (13).
        EODirectPayment = EOPCashPu
        EODepense = EOPCashPu
        EOperationCashManagement = EOPCashPu
        EOperationCreditAvoir = EOPCashPu
        ' A card withdrawal.
        EOPPrelevement = EOperationWithdrawal
    End Enum

    ''' <summary>
    ''' The state of a cash session (column Status of SCashState), a set of flags. An open session
    ''' has none: its database is GPath\DB\&lt;company&gt;\&lt;company&gt;-&lt;user&gt;-&lt;model&gt;-&lt;desk&gt;.mdb.
    ''' Once stopped it moves to GPath\DB\&lt;company&gt;\&lt;yyyymmdd&gt;\...-&lt;position&gt;.mdb.
    ''' </summary>
    <Flags>
    Public Enum ECashStateStatus
        ECSOpen = 0
        ''' <summary>Stopped at the till (or created stopped).</summary>
        CSSClosed = 1
        ''' <summary>Changed in adjustment after it was stopped.</summary>
        CSSAdjust = 2
        ''' <summary>Sent to the central desk.</summary>
        ECSSTransmitted = 4
        ''' <summary>Received by the central desk: the adjustment can only consult it.</summary>
        ECSSReceived = 8
        ''' <summary>Validated by the accounting.</summary>
        ECSSAdjusted = 16
        CSSCashUp = 32
        CSSManagement = 64

        eCSSCommited = ECSOpen
        ECashStateStatusClosed = ECSOpen
        ECSSStopped = CSSClosed
        ECSAdjusted = CSSAdjust
        ECSSReaffected = CSSAdjust
    End Enum
End Module

''' <summary>The values of the sale library that the till reads by name.</summary>
Public Class GSLGlobalClass
    ''' <summary>The last operation when the sale context (client, contract customer, voucher) may still change.</summary>
    Public Const DefB2CSale As EOperation = EOperation.EOPStar
End Class
