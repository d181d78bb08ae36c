' Declares the shared data types of the sale interface: a structure that bundles the mandatory
' travel data of one sale, and the enumerations that name screens, modes and print or display
' options. The types hold no logic of their own; other code fills the structure and compares
' against the enum values. Option Strict Off lets the project use late-bound calls and implicit
' narrowing conversions without compile errors.
Option Strict Off
Option Explicit On

Imports GDeclaration = GSale.GDeclaration
Imports GDevGlobal = GDevice.GDevGlobal
Imports GCGlobal = GCard.GCGlobal
Imports GGCSGlobal = GGCardSystem.GCSGlobal
Imports GUIGlobal = GUI.GUIGlobal
Imports GMGlobal = GGCLient.GGCGlobal
Imports GWGCSGlobal = GWGCardSystem.GWGCSGlobal
Imports GWGCDGlobal = GWGCard.GWGCDGlobal
Imports GBGlobal = GBasic.GBGlobal
Imports GSDGlobal = GSDControl.GSDGlobal
Imports GGPLApplicaiton = GPLApplication.GGPLApplication
Imports GACPermission = GAction.GACPermission
Imports GPGlobal = GPicture.GPGlobal
Imports GDGlobal = GData.GDGlobal

Module GDeclaration

    '-- Structure de stockage des informations de voyage obligatoire
	Public Structure OutDataPermission
		Public B2C As GGCLient.gClient
		Public B2B As GData.gContractCustomer
		Public Voucher As String
		Public PriceGroup As GData.gPriceGroup
		Public Ticket As GData.gTicket
        Public TicketUsage As Short
        Public Price As Double
		Public StartValidityDate As Date
		Public NumberOfUnit As Integer
	End Structure

	'-- Enumération spéciales de la dll
	Public Enum EUISaleDomain
		EUISDSale = 1
		EUISDOperation1
		EUISDOperationSale
		EUISDOperation3
		EUISDOperationPayment
		EUISDOperationRepayment
		EUISDInitials
		EUISDStatBarText
		EUISDPayment
		EUISDRePayment
		EUISDTapes
		EUISDMsgBox
		EUISDLinkTicket
		EUISDConnect
		EUISDMoreInfo
		EUISDDetailLinkTicket
		EUISDDetailWindow
		EUISDfrmServers
		EUISDSupport = 20
		EUISDConfig
		EUISDListTicket
		EUISDSaveConfig
		EUISDReport
		EUISDListTapeOther
		EUISDCurrency = 27
		EUISDOperationVoucher
		EUISDOperationVoucherNoCancel
		EUISDMGUISale
		EUISDGUISale
		EUISDConnectAdj
		EUISDAdj
		EUISDBalance = 35
		EUISDSearchMoreInfo
		EUISDCancel
		EUISDSearchTicketNumber
		EUISDSearchCustomer
		EUISDSearchVoucher
		EUISDGetSupport
		EUISDOperation1NoCancel
		EUISDOperationSaleNoCancel
		EUISDGSMFreeTime
		EUISDGSMSDControl
		EUISDStock
		EUISDOperationType
		EUISDStopCashDesk
		EUISDChange
		EUISDTemposki
		EUISDMagCard
		EUISDCustomerCapture
		EUISDMGUISaleReport
		EUISDPhSupport
		EUISDAccountingDate
		EUISDStartCashRemark
		EUISDCancelTransaction
		EUISDSearchPayment
		EUISDPaymentMoreInfo
		EUISDSMRental
		EUISDSReportStockPrinted
		EUISDSReportStockSend
		EUISDControlStock
		EUISDSHistoryBook
		EUISDfrmHistoryBook
		EUISDfrmChoiceClient
		EUISDSearchClient
        EUISDfrmMainOrder
        EUISDfrmSearchTransaction
        EUISDfrmAutoPrint
        EUISDGSMOrder
        EUISDGSMClient
        EUISDGSMLoyalty
        EUISDfrmSDCancel
        EUISDfrmSDRefund
        EUISDfrmSDReload
        EUISDConnectSuper
        EUISDDuplicate
        EUISDOperationVoucherCancelByCard
        EUISDSMStock
        GSDManageForm
        GSMPhoto
		GGlobal '-- Identification transversale Obligatoire pour l'utilisation dans les fenêtres passerelles
	End Enum
    ''' <summary>
    ''' No explicit values, so EUISMSale is 0, EUISMadj 1 and EUISMConfig 2; a variable of this type
    ''' that was never assigned reads as sale mode.
    ''' </summary>
    Public Enum EUISaleMode

        EUISMSale
        EUISMadj
        EUISMConfig
    End Enum

    Public Enum ECutKeyDisplay
        ECKDCode = 1
        ECKDLabel
    End Enum

    Public Enum EGridScroll
        EGSTop = 1
        EGSBottom
    End Enum

    Public Enum EInvoicingReportType
        EIRTNormalQuality = 1
        EIRTSmallSize
    End Enum

    ''' <summary>
    ''' EAutoPrintTicket follows EAPTStd and so equals 2, while EAPTUnknown is 0 and is the value of
    ''' an unassigned variable.
    ''' </summary>
    Public Enum EAutoPrintType
        EAPTUnknown = 0
        EAPTStd = 1
        EAutoPrintTicket
    End Enum

    ''' <summary>
    ''' Values run from 0 to 6 in declaration order, ETOCancel through ETOCalcul, so reordering
    ''' members changes their numbers.
    ''' </summary>
    Public Enum ETapeOther
        ETOCancel = 0
        ETODiscount
        ETODetail
        ETOLinkTicket
        ETOGrid
        ETOStopPrint
        ETOCalcul
    End Enum

    Public Enum ELinkTicketMode
        ELTMDefault = 0
        ELTMNoLinkTicket
    End Enum

    Public Enum EEditTicketMode
        DefaultMode = 0
        NoPrint
        ForceImmediate
    End Enum

    Public Enum ENumberOperationByClient
        ENOBCOneOperation = 1
        ENOBCSeveralOperation
    End Enum


    Public Enum EAddNewUpdateSOperation
        EAddNewMode = 1
        EUpdateMode
    End Enum

    ''' <summary>
    ''' Zero is EUseOfClientList, so an unassigned variable of this type selects the client list.
    ''' </summary>
    Public Enum EUseOfFamily
        EUseOfClientList = 0
        EUseOfFamilyList
    End Enum
End Module
