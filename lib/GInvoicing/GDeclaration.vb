''' <summary>The kinds and codes of the invoicing library.</summary>
Public Module GDeclaration
    ''' <summary>The two invoices that a contract customer may have in progress at a time.</summary>
    Public Enum EInvoiceType
        ''' <summary>The invoice of the customer's sales.</summary>
        EInvoice = 0
        ''' <summary>The invoice that a contract's follow-up makes of what its contract bills (GAbstractContractFollowup).</summary>
        ECreditInvoice = 1
    End Enum

    Public Enum EInvoiceStatus
        ''' <summary>Made, and calculated again as often as asked.</summary>
        EProgress = 0
        ''' <summary>Validated: what it billed counts as invoiced.</summary>
        EValidate = 1
    End Enum

    ''' <summary>The kinds of invoices of amount 0 that are made all the same (GIConfig.NullInvoice).</summary>
    <Flags>
    Public Enum ENullInvoice
        ''' <summary>All its lines are cancelled (quantity 0).</summary>
        ENullInvoiceTypeAllCancelled = 1
        ''' <summary>Its sales were paid at the cash desk.</summary>
        ENullInvoiceTypeAllSalePayment = 2
        ''' <summary>All its lines were given free.</summary>
        ENullInvoiceTypeAllFree = 4
    End Enum

    ''' <summary>The kinds of the lines of an invoice (table InvoiceDetail).</summary>
    Public Enum EInvoiceDetailType
        EInvoice = 0
        ESalePayment = 1
        ETermPayment = 2
        EInformation = 3
    End Enum

    ''' <summary>The date that an invoice is dated (GInvoice.CalculateInvoiceDate).</summary>
    Public Enum EIDateMode
        ''' <summary>The date given when it is made.</summary>
        EIDMInvoiceDate = 0
        ''' <summary>The last day of its period.</summary>
        EIDMEndDate = 1
    End Enum

    ''' <summary>The domains of the messages of the invoicing plug-ins' message files.</summary>
    Public Enum EMessage
        EError = 0
    End Enum
End Module
