Imports GSale
Imports GBasic
Imports GDATA
Imports GDevice
Imports GDeclaration
Imports GCommonClient
Imports GXCombo
Imports GXMask
Imports GXNumeric
Imports GXListBox
Imports GXECombo
Imports System.Threading
Imports GWGSDControl
Imports GReport
Imports GReservation
Imports GComm
Imports GDCCardSystem
Imports GWGCardSystem
Imports GBCard
Imports GACSki370
Imports GFreeTime
Imports GReportClient
Imports GUI
Imports GPicture
Imports GRental
Imports GStock
Imports Tempo
Imports GCard
Imports GWGCard
Imports GWGClient
Imports GPLApplication
Imports GBasicCS
Imports Skidata.Internationalization
Imports GBCoupon
Imports GACPermission

Partial Friend Class frmSale
    Inherits System.Windows.Forms.Form

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' This tooltip is declared without WithEvents, so no Handles clause can attach to it. The main
	''' menu below is declared the same way.
	''' </summary>
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents cmdMagneticCard As System.Windows.Forms.Button
	Public MainMenu1 As System.Windows.Forms.MainMenu

	''' <summary>
	''' This field is Shared, so it holds a single form instance for the whole application, not one
	''' per caller.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmSale
	''' <summary>
	''' This flag is also Shared and is False until something sets it.
	''' </summary>
	Private Shared m_InitializingDefInstance As Boolean

	''' <summary>
	''' Twelve is the same count as the F1 to F12 buttons in each row and as the tape labels 0 to
	''' 11.
	''' </summary>
	Private Const NbFraOperation As Short = 12

	''' <summary>
	''' These are consecutive positions 0 to 10, eleven columns in this order. Inserting a column in
	''' the middle means shifting every later value by one.
	''' </summary>
	Private Const ColRef As Short = 0
	Private Const ColTra As Short = 1
	Private Const ColOpe2 As Short = 2
	Private Const ColIn As Short = 3
	Private Const ColOpe As Short = 4
	Private Const ColQte As Short = 5
	Private Const ColCod As Short = 6
	Private Const ColInd As Short = 7
	Private Const ColDis As Short = 8
	Private Const ColPri As Short = 9
	Private Const ColAmo As Short = 10
	''' <summary>
	''' Eleven is the highest tape label index, not the label count. A loop "For i = 0 To NBTAPE"
	''' visits all twelve labels, while "For i = 1 To NBTAPE" skips label 0.
	''' </summary>
	Private Const NBTAPE As Short = 11
	Private Const NBTICKET As Short = 5
	Private Const NBLABEL As Short = 21
	Private Const NBSPACE As Short = 25

	Private MessCTimeTitle As String

	Private MessCTime As String

	Private bComponentsLoaded As Boolean
    Private EscapeKey As Boolean 'Si l'agent a appuye sur escape quand on ne veut pas penser le ticket.
    Private bEnterTicketCode As Boolean 'true si l'agent a entre un code ticket

	Private ColorGrid As Boolean
    'Declarations pour le mode Menu-Caisse

	''' <summary>
	''' The Boolean fields of this form start as False until they are set. DisplayKeyboard is
	''' Public, so callers outside the form can change it.
	''' </summary>
	Public DisplayKeyboard As Boolean
	Private ChooseTicketWithMouse As Boolean


	Private OldInternalRef As Double

	Private WaitEndPrint As Boolean
    Public EditTransactionCode As Integer	'	Param en Entree et sortie de la forme, pour la forme VbatSale


	Public FirstTime As Boolean
	Public NbOptional As Short

	Private OldTicketCode As String 'Memorisation du OldTicketCode pour le mag
	Private OldTicketCompanyCode As String

	Private OKSetFocus As Boolean
	''' <summary>
	''' This array also stays Nothing until it is sized, so a reader must check for Nothing before
	''' using its length or an index.
	''' </summary>
	Private tTicketCodes() As String

	Private reqPriceGroup As String

	Public SSaleMoreInfo As GSSaleMoreInfo 'Tableau avec pour chaque ligne un objet classe GSaleMoreInfo reoupere des infos periode, franchise etc

	Public AllMoreInfo As Boolean
	Public TitleMoreInfo As String 'Nom utilise par Mag pour la forme moreinfo
	Public OKForAll As Boolean 'S'il est passes en mode applique a tous les articles

	Public AddTicket As Boolean
	Private PEmpty As Boolean

	''' <summary>
	''' This is an Integer and starts at 0 until a transaction code is stored in it.
	''' </summary>
	Private MyTransactionCode As Integer
	Public LockedContractCustomer As String


	''' <summary>
	''' These flags start as False, so the locked contract customer counts as not yet set up until
	''' the flag is raised.
	''' </summary>
	Private bInitLockedContractCustomerDone As Boolean

	Private bLockComboContractCustomer As Boolean

	''' <summary>
	''' Both totals are Double. A sum of decimal prices may carry a tiny binary remainder, so
	''' compare them to zero or to each other with rounding, not with exact equality.
	''' </summary>
	Private CurrencyTotalAmount As Double 'Montant Total du caddie en devise
	Private TotalAmount As Double 'Montant Total du caddie en taria.e.
	Private OKSelectCurrency As Boolean

	Private StopCashdeskMode As Boolean
	Public IsAdjusted As Boolean

	Private bUnloadBecauseDongle As Boolean
	Private bCheckDonglePrint As Boolean
	Private bCheckDongleNoPrint As Boolean
	Public ContractCustomerCodes As GBasic.GCollectionString 'codes clients contrats
	Public PriceGroupCodes As GBasic.GCollectionString 'codes groupe de prix
	Public TicketCodes As GBasic.GCollectionString 'codes tickets
	Public TicketUsages As GBasic.GCollectionString 'codes usages
	Public CustomerTypeCode As GBasic.GBString
	''' <summary>
	''' Both limits are Short, so neither can hold a quantity above 32767.
	''' </summary>
	Public MinQuantity As Short 'qte mini d'articles active
	Public MaxQuantity As Short 'qte maxi d'articles active
    Public bSaleWithLoyaltyCard As Boolean 'indique si vente avec carte fidelite

	Public TempoDebit As Boolean 'TempoDebit type vente
     ''' <summary>
     ''' This Integer starts at 0 until a value is stored in it.
     ''' </summary>
     Private _ChooseSupportCountCaution As Integer
End Class
