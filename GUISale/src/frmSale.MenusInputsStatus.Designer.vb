Partial Class frmSale
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

    Public WithEvents mnuAppro As System.Windows.Forms.MenuItem
    Public WithEvents mnuSupport As System.Windows.Forms.MenuItem
    Public WithEvents mnuFollowTicket As System.Windows.Forms.MenuItem
    Public WithEvents mnuFollowKeycard As System.Windows.Forms.MenuItem
    Public WithEvents mnuBlockTicket As System.Windows.Forms.MenuItem
    Public WithEvents mnuBlockKeycard As System.Windows.Forms.MenuItem
    Public WithEvents mnuAutoControl As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelpDoc As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelpSeparator1 As System.Windows.Forms.MenuItem
    Public WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents cboTicket As System.Windows.Forms.ComboBox
    Friend WithEvents mskAmountPay As GXNumeric.GNumeric
    Friend WithEvents mskTicketPrice As GXNumeric.GNumeric
    Friend WithEvents mskAmountRePay As GXNumeric.GNumeric
    Friend WithEvents mnuConnectSuper As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDuplicate As System.Windows.Forms.MenuItem
    Friend WithEvents mskStartValidityDate As GXMask.GMask
    Public WithEvents cmdFamily As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusPanelMessage As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusPanelDate As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusPanelTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusPanelAccessControlServer As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuServers As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRecycleSupport As System.Windows.Forms.MenuItem
    Public WithEvents mnuReportFreeBookDetailed As System.Windows.Forms.MenuItem
    Friend WithEvents txtTicketCode As System.Windows.Forms.TextBox
#End Region 

End Class
