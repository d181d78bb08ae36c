''' <summary>
''' The kinds and codes of the data library. A member given under two names stands for one value:
''' the sale till names some of them in two ways.
''' </summary>
Public Module GDeclaration
    ''' <summary>How a ticket's price is found at the sale.</summary>
    Public Enum ETicketPriceMode
        ''' <summary>The price of the price group, as it stands.</summary>
        PriceGroup = 0
        ''' <summary>
        ''' The cashier types the price in; in a discount price group, the percentage taken off the
        ''' price of the price group.
        ''' </summary>
        ETPMFree = 1
        EPMManual = 1
        ModeManual = 1
        EPMPercent = 1
        ''' <summary>The price of the price group is for one unit; the cashier types the number of units.</summary>
        ETPMQuantityThenPrice = 4
        EPMNumberUnit = 4
        ppTicketPriceModeNumberOfUnits = 4
        ''' <summary>The ticket can't be sold without a price in the price group.</summary>
        ETPMNoPrice = 5
        ''' <summary>A permission with a limited number of passages, at the price of the price group.</summary>
        ppTicketPriceModeLimited = 6
        ''' <summary>A permission with unlimited passages, at the price of the price group.</summary>
        ppTicketPriceModeUnLimited = 7
    End Enum

    ''' <summary>What a permission on a ticket counts.</summary>
    Public Enum ETicketPermissionType
        ppTicketPermissionTypeConsecutiveDay = 0
        ppTicketPermissionTypeHours = 1
        ppTicketPermissionTypePoints = 2
    End Enum

    ''' <summary>The date that a ticket's sale calendar checks (GTicket.ValidateSale).</summary>
    Public Enum ESaleValidityRule
        ''' <summary>The date of the sale.</summary>
        ESVRSaleDate = 0
        ''' <summary>The start of validity of the ticket sold.</summary>
        ESVRPriceGroup = 1
        ''' <summary>The end of validity of the ticket sold.</summary>
        ESVRPriceValidityDate = 2
    End Enum

    ''' <summary>How a cancellation finds the ticket it cancels.</summary>
    Public Enum ERetrainingType
        ''' <summary>By the reference of the sale operation.</summary>
        ERTCRefNumber = 0
        ''' <summary>By the number printed on the ticket.</summary>
        ERTCTicketNumber = 1
    End Enum

    ''' <summary>Which support of a ticket: the one it is sold on or the one its cancellation is printed on.</summary>
    Public Enum ETicketSupportType
        Support = 0
        CSupport = 1
    End Enum

    ''' <summary>What a printing format prints.</summary>
    Public Enum EPFType
        ''' <summary>A ticket of any kind: a format for a sale or for a cancellation.</summary>
        EPFTTicket = 0
        EPFTSale = 1
        EPFTCancellation = 2
    End Enum

    ''' <summary>How a link ticket goes with its main ticket.</summary>
    Public Enum ELinkTicketType
        ''' <summary>Sold with the main ticket, always.</summary>
        eLinkMandatory = 0
        ''' <summary>Offered with the main ticket; the cashier chooses.</summary>
        eLinkWithOptional = 1
        ''' <summary>Offered with the main ticket and listed under a caption.</summary>
        eLinkOptionalWithLabel = 2
        ''' <summary>As a filter: only the links printed on the main ticket's print (or none).</summary>
        EPrintedOrNothing = 3
    End Enum

    ''' <summary>The kinds of a price group.</summary>
    Public Enum EPriceGroupType
        EPTStandard = 0
        ''' <summary>
        ''' Its prices carry a discount rate (Price.DiscountPrice, a percentage), which varies with
        ''' the ticket and the period.
        ''' </summary>
        EPTDiscount = 1
        EPGDiscountVariableTicket = 1
        VariablePriceGroup = 1
        ''' <summary>Sold against vouchers: the price is typed in.</summary>
        EPTVoucher = 2
    End Enum

    ''' <summary>How an amount is rounded to a currency's business precision.</summary>
    Public Enum ERoundMode
        ERMNearest = 0
        ERMRound = 0
        ''' <summary>Up, away from zero.</summary>
        ERMOver = 1
    End Enum

    ''' <summary>The kinds of a currency.</summary>
    Public Enum ECurrencyType
        ECTStandard = 0
        ''' <summary>The euro itself.</summary>
        ECTEuro = 1
        EuroCurrencyType = 1
        ''' <summary>A currency shown with its value in euro.</summary>
        ECTWithEuro = 2
    End Enum

    ''' <summary>The kinds of a calendar; a period type and its periods belong to a calendar of one kind.</summary>
    Public Enum ECalendarType
        ''' <summary>The periods that decide the prices of a price group.</summary>
        ECTPrice = 0
        ''' <summary>The periods in which the sale of a price group stops.</summary>
        ECTStopSale = 1
        ''' <summary>The sessions that a more info offers.</summary>
        Session = 2
        ''' <summary>The periods in which a ticket or a contract customer may be sold to.</summary>
        ECTSale = 3
    End Enum

    ''' <summary>
    ''' The kinds of a more info (an extra piece of information asked at the sale). Each kind is also
    ''' named by the category that the till lets the cashier fill in at the sale and at a payment.
    ''' </summary>
    Public Enum EMoreInfoType
        EMITtext = 0
        StringSingleLine = 0
        EMITLicenceCategory = 0
        EMITdate = 1
        EMITActivityCategory = 1
        EMIPhoto = 2
        eMoreInfoPicture = 2
        EMITContract = 2
        ''' <summary>A period of a calendar, chosen from those starting on the day of validity.</summary>
        ESession = 3
        Period = 3
        EMITCustomer = 3
        StringMultiLine = 4
        EMITCommercialCategory = 4
    End Enum

    ''' <summary>The domains of the sale till's message file that tell about data.</summary>
    Public Enum EMessages
        EMMoreInfo = 84
    End Enum

    ''' <summary>The messages of domain EMMoreInfo.</summary>
    Public Enum EMoreInfoMessages
        EMINoClientInBadge = 0
        EMINoRead = 1
        EMITransfert = 2
        EMICardExpired = 3
        EMISkiPassNotFound = 4
    End Enum

    ''' <summary>The kinds of cards that the card systems handle.</summary>
    Public Enum ECardType
        ECardTypeDebit = 0
        ECardTypeCredit = 1
        ECardTypeMemberCard = 2
        ECardTypeSkiTime = 3
        ECFreeTime = 4
    End Enum

    ''' <summary>The kinds of a cash desk, and the kinds that GCashDesk.TypeCodeIs tests.</summary>
    Public Enum ECashDeskType
        ECDTSale = 0
        ECDTCentral = 1
        ECDTAuxiliary = 2
        ''' <summary>Tests a central or an auxiliary central desk.</summary>
        ECDTAnyCentral = 3
        ''' <summary>Tests the cash desk of this computer (its lock key).</summary>
        EMyCashDesk = 4
    End Enum

    ''' <summary>The kinds of contract that a contract customer has.</summary>
    Public Enum EContractCUType
        eCC_Ticket = 0
        eCC_Card = 1
        eCC_BedDay = 2
        eCC_FlightTicket = 3
        eCC_Ride = 4
        eCC_FlightReservation = 5
        eCC_Comm = 6
    End Enum

    ''' <summary>How the lists of contract customers are sorted.</summary>
    Public Enum EOrderContractCustomer
        EOCCName = 0
        EOCCCode = 1
        eOrderCode = 1
        ByCode = 1
    End Enum

    ''' <summary>The databases whose place the admin tool sets.</summary>
    Public Enum EDatabaseDescriptor
        TransactionAccount = 0
        ProviderAccount = 1
        Barcode = 2
        Employee = 3
    End Enum

    ''' <summary>The kinds of ticket groups (GetGroupTypeCode gives the code that stands for each).</summary>
    Public Enum EGroupTypeCode
        EGroupe = 0
    End Enum

    ''' <summary>What a unit counts (Unit.RefUnit).</summary>
    Public Enum TRef
        ENumberOfMinute = 0
        ENumberOfHour = 1
        ENumberOfDay = 2
        ENumberOfMonth = 3
    End Enum

    ''' <summary>The modes of the sale till.</summary>
    Public Enum EUISaleMode
        EUISMSale = 0
    End Enum
End Module

''' <summary>How a more info is entered: with no check, or checked as not in use elsewhere.</summary>
Public Enum EMoreInfoProcess
    ''' <summary>Typed or chosen with no check; any other value asks the sale library for an in-use check.</summary>
    Standard = 0
End Enum
