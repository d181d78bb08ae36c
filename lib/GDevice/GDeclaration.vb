Public Module GDeclaration
    ''' <summary>State of a request, as kept in its INPROCESS file.</summary>
    Public Enum ERequestStatus
        ' The sale till reads the numbers: 0, 1, 5, 9, 18 and 19 still wait for the print task,
        ' 4 is printed, 22 is printed and told, 21 to 26, 42 and 70 failed for good; any other
        ' asks the cashier to retry or cancel.
        EAttente = 0
        EInProcess = 1
        EError = 3
        ESuccess = 4
        EWaitPrinterResponse = 5
        EPrinterOff = 7
        ERSWaiting = 9
        EWrongTicketReading = 10
        EDuplicate = 11
        ERSPaused = 12
        ERSPrepareToCancel = 18
        RSFalseCancel = 21
        ESuccessImmediatePrint = 22
        ECanceled = 23
        ERSCardLost = 24
        ERSCardRetained = 25
        EWrongTicketWriting = 26
        ETicketNumberControlError = 42
        ERSTimoutExceed = 70
        ' The names the sale till gives the same states.
        ERSToPrint = EAttente
        ERSTreating = EInProcess
        ERSSuccess = ESuccess
        ERSCancelled = ECanceled
    End Enum

    ''' <summary>What the print task is asked to do with a request.</summary>
    Public Enum ERequestType
        ERTicket = 0
        EPrint = 1
        EReadTransaction = 2
        ERecycle = 3
        EWriteRental = 4
        EReadRental = 5
        EReadSerialNumber = 6
        EMonetic = 7
        ' The names the sale till gives the same requests: a cancellation or a sticker is printed
        ' as a document.
        ERTTicket = ERTicket
        ERTCancellation = EPrint
        eRequestSticker = EPrint
        ERERecycle = ERecycle
        ERTReadSerialNumber = EReadSerialNumber
    End Enum

    Public Enum EPrinterType
        ePrinterTicket = 1
        ePrinterDocument = 2
        ePrinterLabel = 3
        ePaymentTerminal = 4
    End Enum

    ''' <summary>The kind of chip of a data carrier.</summary>
    Public Enum EChipType
        Binary = 1
    End Enum

    ''' <summary>The kind of support a card system is chosen for; none means any.</summary>
    Public Enum ECardSupportType
        ECSTNone = 0
    End Enum

    ''' <summary>Where a printer takes the paper or card from.</summary>
    Public Enum EPaperSource
        EPaperSourceDefault = 0
        EPaperSourceAuto = 1
        EPSFrontKeyCard = 2
        EPSExternalTokenZone = 3
        EPSOnitContactLess = 4
        EPSOnitPistoneroCF = 5
        EPSOnitPistoneroCT = 6
    End Enum

    Public Enum EReaderType
        ERTLocal = 0
        EReaderSAGEM_T = 1
        ESheetFeeder = 2
    End Enum

    ''' <summary>The media a support is made of.</summary>
    Public Enum MediaTypeEnum
        All = 0
        Paper = 1
        Card = 2
    End Enum

    Public Enum SupportTypeEnum
        EPrintSupport = 0
        EPaper = 1
        EKeycard = 2
        EStoCardInfo = 3
        Support = 4
        CSupport = 5
        Printer = 6
    End Enum
End Module
