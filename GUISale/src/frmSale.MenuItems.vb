' Declares the controls of the sale form that this partial class exposes: two group-box fields and
' the menu items under the cash desk, report, evidence, search and stock menus. Each is a public
' WithEvents field, so other code can reach it, and handler methods declared with a Handles clause
' on it are wired to whichever instance the field holds.
#Region " Imported Namespaces "

Imports System.Windows.Forms

Imports Microsoft.Win32

Imports Ski.Gui.frmErrorReport
Imports Ski.Data.Server
Imports Ski.Data
Imports Ski.Sale
Imports Ski.SerialDevice
Imports Ski.Gui.frmAction
Imports Ski.Device
Imports Ski.Basic.MultiLanguage

#End Region

Partial Friend Class frmSale
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Assigning a new control to a WithEvents field detaches its Handles-bound handlers from the
    ''' old instance and attaches them to the new one.
    ''' </summary>
    Public WithEvents fraTransaction As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The VB6 compatibility GroupBoxArray keeps several group boxes under one name, addressed by
    ''' index, so a single handler can serve all of them and look up the index from the sender.
    ''' </summary>
    Public WithEvents fraOperation As Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray
    Public WithEvents mnuCashDeskConfig As System.Windows.Forms.MenuItem
    Public WithEvents mnuAutoPrint As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Separator fields are MenuItem instances like the rest, so code can show or hide them
    ''' together with their neighbouring items.
    ''' </summary>
    Public WithEvents mnuCashDeskSeparator6 As System.Windows.Forms.MenuItem
    Public WithEvents mnuCashDeskExit As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The order in which these fields are declared has no effect on the order in which the items
    ''' appear in the menu.
    ''' </summary>
    Public WithEvents mnuCashDesk As System.Windows.Forms.MenuItem
    Public WithEvents mnuReportPosition As System.Windows.Forms.MenuItem
    Public WithEvents mnuReportSeparator1 As System.Windows.Forms.MenuItem
    Public WithEvents mnuReportSaleBook As System.Windows.Forms.MenuItem
    Public WithEvents mnuReportTermBook As System.Windows.Forms.MenuItem
    Public WithEvents mnuReportCancelBook As System.Windows.Forms.MenuItem
    Public WithEvents mnuReportFreeBook As System.Windows.Forms.MenuItem
    Public WithEvents mnuReportSeparator2 As System.Windows.Forms.MenuItem
    Public WithEvents mnuReportListPayment As System.Windows.Forms.MenuItem
    Public WithEvents mnuReportListTerm As System.Windows.Forms.MenuItem
    Public WithEvents mnuReportSeparator3 As System.Windows.Forms.MenuItem
    Public WithEvents mnuReportBalance As System.Windows.Forms.MenuItem
    Public WithEvents mnuReportSeparator4 As System.Windows.Forms.MenuItem
    Public WithEvents mnuReportStockPrinted As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Used as declared; any code that refers to this item must spell it the same way.
    ''' </summary>
    Public WithEvents mnuReportSerparato6 As System.Windows.Forms.MenuItem
    Public WithEvents mnuReportRecycledKeycard As System.Windows.Forms.MenuItem
    Public WithEvents mnuReportSeparator5 As System.Windows.Forms.MenuItem
    Public WithEvents mnuReportHistoryBook As System.Windows.Forms.MenuItem
    Public WithEvents mnuReport As System.Windows.Forms.MenuItem
    Public WithEvents mnuEvidenceReceipt As System.Windows.Forms.MenuItem
    Public WithEvents mnuEvidenceDeliveryForm As System.Windows.Forms.MenuItem
    Public WithEvents mnuEvidence As System.Windows.Forms.MenuItem
    Public WithEvents mnuSearchNumTicket As System.Windows.Forms.MenuItem
    Public WithEvents mnuSearchMoreInfo As System.Windows.Forms.MenuItem
    Public WithEvents mnuSearchContractCustomer As System.Windows.Forms.MenuItem
    Public WithEvents mnuSearchPayment As System.Windows.Forms.MenuItem
    Public WithEvents mnuSearchTransaction As System.Windows.Forms.MenuItem
    Public WithEvents mnuSearchVoucher As System.Windows.Forms.MenuItem
    Public WithEvents mnuSearch As System.Windows.Forms.MenuItem
    Public WithEvents mnuStock As System.Windows.Forms.MenuItem
#End Region
End Class
