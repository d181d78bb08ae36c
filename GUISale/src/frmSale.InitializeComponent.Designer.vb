Partial Friend Class frmSale
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSale))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOrder = New System.Windows.Forms.Button
        Me.cmdMagneticCard = New System.Windows.Forms.Button
        Me.cmdFidelity = New System.Windows.Forms.Button
        Me.cmdTempoSki = New System.Windows.Forms.Button
        Me.TDBGridSale = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me._fraOperation_2 = New System.Windows.Forms.GroupBox
        Me.mskAmountRePay = New GXNumeric.GNumeric
        Me.fraRepayCurrency = New System.Windows.Forms.GroupBox
        Me.lblRepayCurrency = New System.Windows.Forms.Label
        Me.cboRePaymentTypeCode = New System.Windows.Forms.ComboBox
        Me.cboRePaymentType = New System.Windows.Forms.ComboBox
        Me.lblRepaymentType = New System.Windows.Forms.Label
        Me.lblAmountRType = New System.Windows.Forms.Label
        Me.fraKeyboard = New System.Windows.Forms.GroupBox
        Me._cmdShiftF_112 = New System.Windows.Forms.Button
        Me._cmdCtrlF_112 = New System.Windows.Forms.Button
        Me._cmdAltF_112 = New System.Windows.Forms.Button
        Me._cmdF_114 = New System.Windows.Forms.Button
        Me._cmdF_115 = New System.Windows.Forms.Button
        Me._cmdF_116 = New System.Windows.Forms.Button
        Me._cmdF_117 = New System.Windows.Forms.Button
        Me._cmdF_118 = New System.Windows.Forms.Button
        Me._cmdF_119 = New System.Windows.Forms.Button
        Me._cmdF_120 = New System.Windows.Forms.Button
        Me._cmdF_121 = New System.Windows.Forms.Button
        Me._cmdF_122 = New System.Windows.Forms.Button
        Me._cmdF_123 = New System.Windows.Forms.Button
        Me._cmdShiftF_113 = New System.Windows.Forms.Button
        Me._cmdShiftF_114 = New System.Windows.Forms.Button
        Me._cmdShiftF_115 = New System.Windows.Forms.Button
        Me._cmdShiftF_116 = New System.Windows.Forms.Button
        Me._cmdShiftF_117 = New System.Windows.Forms.Button
        Me._cmdShiftF_118 = New System.Windows.Forms.Button
        Me._cmdShiftF_119 = New System.Windows.Forms.Button
        Me._cmdShiftF_120 = New System.Windows.Forms.Button
        Me._cmdShiftF_121 = New System.Windows.Forms.Button
        Me._cmdShiftF_122 = New System.Windows.Forms.Button
        Me._cmdShiftF_123 = New System.Windows.Forms.Button
        Me._cmdAltF_114 = New System.Windows.Forms.Button
        Me._cmdAltF_115 = New System.Windows.Forms.Button
        Me._cmdAltF_116 = New System.Windows.Forms.Button
        Me._cmdAltF_117 = New System.Windows.Forms.Button
        Me._cmdAltF_118 = New System.Windows.Forms.Button
        Me._cmdAltF_119 = New System.Windows.Forms.Button
        Me._cmdAltF_120 = New System.Windows.Forms.Button
        Me._cmdAltF_121 = New System.Windows.Forms.Button
        Me._cmdAltF_122 = New System.Windows.Forms.Button
        Me._cmdAltF_123 = New System.Windows.Forms.Button
        Me._cmdF_113 = New System.Windows.Forms.Button
        Me._cmdF_112 = New System.Windows.Forms.Button
        Me._cmdCtrlF_113 = New System.Windows.Forms.Button
        Me._cmdAltF_113 = New System.Windows.Forms.Button
        Me._cmdCtrlF_115 = New System.Windows.Forms.Button
        Me._cmdCtrlF_116 = New System.Windows.Forms.Button
        Me._cmdCtrlF_117 = New System.Windows.Forms.Button
        Me._cmdCtrlF_118 = New System.Windows.Forms.Button
        Me._cmdCtrlF_119 = New System.Windows.Forms.Button
        Me._cmdCtrlF_120 = New System.Windows.Forms.Button
        Me._cmdCtrlF_121 = New System.Windows.Forms.Button
        Me._cmdCtrlF_122 = New System.Windows.Forms.Button
        Me._cmdCtrlF_123 = New System.Windows.Forms.Button
        Me._cmdCtrlF_114 = New System.Windows.Forms.Button
        Me.lblShift = New System.Windows.Forms.Label
        Me.lblCtrl = New System.Windows.Forms.Label
        Me.lblAlt = New System.Windows.Forms.Label
        Me._lblTapesF_0 = New System.Windows.Forms.Label
        Me._lblTapesF_1 = New System.Windows.Forms.Label
        Me._lblTapesF_2 = New System.Windows.Forms.Label
        Me._lblTapesF_3 = New System.Windows.Forms.Label
        Me._lblTapesF_4 = New System.Windows.Forms.Label
        Me._lblTapesF_5 = New System.Windows.Forms.Label
        Me._lblTapesF_6 = New System.Windows.Forms.Label
        Me._lblTapesF_7 = New System.Windows.Forms.Label
        Me._lblTapesF_8 = New System.Windows.Forms.Label
        Me._lblTapesF_9 = New System.Windows.Forms.Label
        Me._lblTapesF_10 = New System.Windows.Forms.Label
        Me._lblTapesF_11 = New System.Windows.Forms.Label
        Me._fraOperation_1 = New System.Windows.Forms.GroupBox
        Me.cmdCalculate = New System.Windows.Forms.Button
        Me.mskAmountPay = New GXNumeric.GNumeric
        Me.fraPayCurrency = New System.Windows.Forms.GroupBox
        Me.lblPayCurrency = New System.Windows.Forms.Label
        Me.cboPaymentTypeCode = New System.Windows.Forms.ComboBox
        Me.cboPaymentType = New System.Windows.Forms.ComboBox
        Me.lblPaymentType = New System.Windows.Forms.Label
        Me.lblAmountType = New System.Windows.Forms.Label
        Me.fraTransaction = New System.Windows.Forms.GroupBox
        Me.cmdFamily = New System.Windows.Forms.Button
        Me.fraCA = New System.Windows.Forms.GroupBox
        Me.lblCAEUR = New System.Windows.Forms.Label
        Me.lblCA = New System.Windows.Forms.Label
        Me.GEcboOperation = New GXECombo.GECombo
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdModify = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.fraPayed = New System.Windows.Forms.GroupBox
        Me.lblTotalAmountEUR = New System.Windows.Forms.Label
        Me.lblTotalAmount = New System.Windows.Forms.Label
        Me._fraOperation_0 = New System.Windows.Forms.GroupBox
        Me.mskStartValidityDate = New GXMask.GMask
        Me.txtTicketCode = New System.Windows.Forms.TextBox
        Me.cboTicket = New System.Windows.Forms.ComboBox
        Me.chkDeposit = New System.Windows.Forms.CheckBox
        Me.fraPU = New System.Windows.Forms.GroupBox
        Me.lblSupp = New System.Windows.Forms.Label
        Me.lblLinkTicket = New System.Windows.Forms.Label
        Me.lblTicketPrice = New System.Windows.Forms.Label
        Me.mskTicketPrice = New GXNumeric.GNumeric
        Me.fraAmount = New System.Windows.Forms.GroupBox
        Me.lblTAmountNoFormat = New System.Windows.Forms.Label
        Me.lblTAmount = New System.Windows.Forms.Label
        Me.mskQuantity = New System.Windows.Forms.TextBox
        Me.mskVoucher = New System.Windows.Forms.TextBox
        Me.GComboContractCustomer = New GXCombo.GCombo
        Me.GComboPriceGroup = New GXCombo.GCombo
        Me.GComboCompany = New GXCombo.GCombo
        Me.lblCTLabel = New System.Windows.Forms.Label
        Me.lblStartValidityDate = New System.Windows.Forms.Label
        Me.lblEndValidityDate = New System.Windows.Forms.Label
        Me.lblValidityDate = New System.Windows.Forms.Label
        Me.lblStartEnd = New System.Windows.Forms.Label
        Me.lblPriceGroup = New System.Windows.Forms.Label
        Me.lblContractCustomer = New System.Windows.Forms.Label
        Me.lblCompany = New System.Windows.Forms.Label
        Me.lblTicket = New System.Windows.Forms.Label
        Me.lblQuantity = New System.Windows.Forms.Label
        Me.lblVoucher = New System.Windows.Forms.Label
        Me.tmrSale = New System.Windows.Forms.Timer(Me.components)
        Me.cmdAltF = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.cmdCtrlF = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.cmdF = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.cmdShiftF = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.fraOperation = New Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray(Me.components)
        Me.lblTapesF = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuCashDesk = New System.Windows.Forms.MenuItem
        Me.mnuCashDeskConfig = New System.Windows.Forms.MenuItem
        Me.mnuCashDeskControl = New System.Windows.Forms.MenuItem
        Me.mnuAutoPrint = New System.Windows.Forms.MenuItem
        Me.mnuConnectSuper = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuServers = New System.Windows.Forms.MenuItem
        Me.mnuCashDeskSeparator6 = New System.Windows.Forms.MenuItem
        Me.mnuCashDeskStop = New System.Windows.Forms.MenuItem
        Me.mnuCashDeskExit = New System.Windows.Forms.MenuItem
        Me.mnuReport = New System.Windows.Forms.MenuItem
        Me.mnuReportPosition = New System.Windows.Forms.MenuItem
        Me.mnuReportSeparator1 = New System.Windows.Forms.MenuItem
        Me.mnuReportSaleBook = New System.Windows.Forms.MenuItem
        Me.mnuReportTermBook = New System.Windows.Forms.MenuItem
        Me.mnuReportCancelBook = New System.Windows.Forms.MenuItem
        Me.mnuReportFreeBook = New System.Windows.Forms.MenuItem
        Me.mnuReportFreeBookDetailed = New System.Windows.Forms.MenuItem
        Me.mnuReportSeparator2 = New System.Windows.Forms.MenuItem
        Me.mnuReportListPayment = New System.Windows.Forms.MenuItem
        Me.mnuReportListTerm = New System.Windows.Forms.MenuItem
        Me.mnuReportSeparator3 = New System.Windows.Forms.MenuItem
        Me.mnuReportBalance = New System.Windows.Forms.MenuItem
        Me.mnuReportSeparator4 = New System.Windows.Forms.MenuItem
        Me.mnuReportStockSendCashDesk = New System.Windows.Forms.MenuItem
        Me.mnuReportStockSendCashState = New System.Windows.Forms.MenuItem
        Me.mnuReportStockPrinted = New System.Windows.Forms.MenuItem
        Me.mnuReportSerparato6 = New System.Windows.Forms.MenuItem
        Me.mnuReportRecycledKeycard = New System.Windows.Forms.MenuItem
        Me.mnuReportSeparator5 = New System.Windows.Forms.MenuItem
        Me.mnuReportHistoryBook = New System.Windows.Forms.MenuItem
        Me.mnuEvidence = New System.Windows.Forms.MenuItem
        Me.mnuEvidenceReceipt = New System.Windows.Forms.MenuItem
        Me.mnuEvidenceDeliveryForm = New System.Windows.Forms.MenuItem
        Me.mnuDuplicate = New System.Windows.Forms.MenuItem
        Me.mnuSearch = New System.Windows.Forms.MenuItem
        Me.mnuSearchNumTicket = New System.Windows.Forms.MenuItem
        Me.mnuSearchMoreInfo = New System.Windows.Forms.MenuItem
        Me.mnuSearchContractCustomer = New System.Windows.Forms.MenuItem
        Me.mnuSearchPayment = New System.Windows.Forms.MenuItem
        Me.mnuSearchTransaction = New System.Windows.Forms.MenuItem
        Me.mnuSearchClient = New System.Windows.Forms.MenuItem
        Me.mnuSearchVoucher = New System.Windows.Forms.MenuItem
        Me.mnuSupport = New System.Windows.Forms.MenuItem
        Me.mnuViewSupport = New System.Windows.Forms.MenuItem
        Me.mnuRecycleSupport = New System.Windows.Forms.MenuItem
        Me.mnuStock = New System.Windows.Forms.MenuItem
        Me.mnuAppro = New System.Windows.Forms.MenuItem
        Me.mnuAutoControl = New System.Windows.Forms.MenuItem
        Me.mnuFollowTicket = New System.Windows.Forms.MenuItem
        Me.mnuFollowKeycard = New System.Windows.Forms.MenuItem
        Me.mnuBlockTicket = New System.Windows.Forms.MenuItem
        Me.mnuBlockKeycard = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuHelpDoc = New System.Windows.Forms.MenuItem
        Me.mnuHelpSeparator1 = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.StatusPanelMessage = New System.Windows.Forms.ToolStripStatusLabel
        Me.StatusPanelAccessControlServer = New System.Windows.Forms.ToolStripStatusLabel
        Me.StatusPanelDate = New System.Windows.Forms.ToolStripStatusLabel
        Me.StatusPanelTime = New System.Windows.Forms.ToolStripStatusLabel
        CType(Me.TDBGridSale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._fraOperation_2.SuspendLayout()
        CType(Me.mskAmountRePay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraRepayCurrency.SuspendLayout()
        Me.fraKeyboard.SuspendLayout()
        Me._fraOperation_1.SuspendLayout()
        CType(Me.mskAmountPay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraPayCurrency.SuspendLayout()
        Me.fraTransaction.SuspendLayout()
        Me.fraCA.SuspendLayout()
        CType(Me.GEcboOperation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraPayed.SuspendLayout()
        Me._fraOperation_0.SuspendLayout()
        CType(Me.mskStartValidityDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraPU.SuspendLayout()
        CType(Me.mskTicketPrice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraAmount.SuspendLayout()
        CType(Me.GComboContractCustomer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboPriceGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboCompany, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdAltF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdCtrlF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdShiftF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fraOperation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblTapesF, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOrder
        '
        Me.cmdOrder.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOrder.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOrder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOrder.Image = CType(resources.GetObject("cmdOrder.Image"), System.Drawing.Image)
        Me.cmdOrder.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdOrder.Location = New System.Drawing.Point(442, 173)
        Me.cmdOrder.Name = "cmdOrder"
        Me.cmdOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOrder.Size = New System.Drawing.Size(63, 50)
        Me.cmdOrder.TabIndex = 18
        Me.cmdOrder.TabStop = False
        Me.cmdOrder.Text = "&Commande"
        Me.cmdOrder.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOrder.UseVisualStyleBackColor = True
        '
        'cmdMagneticCard
        '
        Me.cmdMagneticCard.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMagneticCard.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMagneticCard.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMagneticCard.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMagneticCard.Image = CType(resources.GetObject("cmdMagneticCard.Image"), System.Drawing.Image)
        Me.cmdMagneticCard.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdMagneticCard.Location = New System.Drawing.Point(182, 173)
        Me.cmdMagneticCard.Name = "cmdMagneticCard"
        Me.cmdMagneticCard.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMagneticCard.Size = New System.Drawing.Size(63, 50)
        Me.cmdMagneticCard.TabIndex = 20
        Me.cmdMagneticCard.TabStop = False
        Me.cmdMagneticCard.Text = "&Monétique"
        Me.cmdMagneticCard.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdMagneticCard.UseVisualStyleBackColor = True
        '
        'cmdFidelity
        '
        Me.cmdFidelity.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFidelity.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFidelity.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFidelity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFidelity.Image = CType(resources.GetObject("cmdFidelity.Image"), System.Drawing.Image)
        Me.cmdFidelity.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdFidelity.Location = New System.Drawing.Point(374, 173)
        Me.cmdFidelity.Name = "cmdFidelity"
        Me.cmdFidelity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFidelity.Size = New System.Drawing.Size(63, 50)
        Me.cmdFidelity.TabIndex = 23
        Me.cmdFidelity.TabStop = False
        Me.cmdFidelity.Text = "&Fidélité"
        Me.cmdFidelity.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdFidelity.UseVisualStyleBackColor = True
        '
        'cmdTempoSki
        '
        Me.cmdTempoSki.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTempoSki.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTempoSki.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTempoSki.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTempoSki.Image = CType(resources.GetObject("cmdTempoSki.Image"), System.Drawing.Image)
        Me.cmdTempoSki.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdTempoSki.Location = New System.Drawing.Point(247, 173)
        Me.cmdTempoSki.Name = "cmdTempoSki"
        Me.cmdTempoSki.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTempoSki.Size = New System.Drawing.Size(63, 50)
        Me.cmdTempoSki.TabIndex = 22
        Me.cmdTempoSki.TabStop = False
        Me.cmdTempoSki.Text = "&Temposki"
        Me.cmdTempoSki.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdTempoSki.UseVisualStyleBackColor = True
        '
        'TDBGridSale
        '
        Me.TDBGridSale.AllowColMove = False
        Me.TDBGridSale.AllowColSelect = False
        Me.TDBGridSale.AllowFilter = False
        Me.TDBGridSale.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.TDBGridSale.AllowSort = False
        Me.TDBGridSale.AllowUpdate = False
        Me.TDBGridSale.BackColor = System.Drawing.SystemColors.Control
        Me.TDBGridSale.CaptionHeight = 20
        Me.TDBGridSale.ExtendRightColumn = True
        Me.TDBGridSale.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDBGridSale.GroupByCaption = "Drag a column header here to group by that column"
        Me.TDBGridSale.Images.Add(CType(resources.GetObject("TDBGridSale.Images"), System.Drawing.Image))
        Me.TDBGridSale.Images.Add(CType(resources.GetObject("TDBGridSale.Images1"), System.Drawing.Image))
        Me.TDBGridSale.Location = New System.Drawing.Point(3, 227)
        Me.TDBGridSale.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.TDBGridSale.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.TDBGridSale.Name = "TDBGridSale"
        Me.TDBGridSale.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TDBGridSale.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TDBGridSale.PreviewInfo.ZoomFactor = 75
        Me.TDBGridSale.PrintInfo.PageSettings = CType(resources.GetObject("TDBGridSale.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TDBGridSale.RowDivider.Color = System.Drawing.SystemColors.GrayText
        Me.TDBGridSale.RowDivider.Style = C1.Win.C1TrueDBGrid.LineStyleEnum.Inset
        Me.TDBGridSale.RowHeight = 34
        Me.TDBGridSale.Size = New System.Drawing.Size(788, 308)
        Me.TDBGridSale.TabIndex = 24
        Me.TDBGridSale.TabStop = False
        Me.TDBGridSale.PropBag = resources.GetString("TDBGridSale.PropBag")
        '
        '_fraOperation_2
        '
        Me._fraOperation_2.BackColor = System.Drawing.SystemColors.Control
        Me._fraOperation_2.Controls.Add(Me.mskAmountRePay)
        Me._fraOperation_2.Controls.Add(Me.fraRepayCurrency)
        Me._fraOperation_2.Controls.Add(Me.cboRePaymentTypeCode)
        Me._fraOperation_2.Controls.Add(Me.cboRePaymentType)
        Me._fraOperation_2.Controls.Add(Me.lblRepaymentType)
        Me._fraOperation_2.Controls.Add(Me.lblAmountRType)
        Me._fraOperation_2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraOperation_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraOperation.SetIndex(Me._fraOperation_2, CType(2, Short))
        Me._fraOperation_2.Location = New System.Drawing.Point(16, 244)
        Me._fraOperation_2.Name = "_fraOperation_2"
        Me._fraOperation_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraOperation_2.Size = New System.Drawing.Size(636, 283)
        Me._fraOperation_2.TabIndex = 42
        Me._fraOperation_2.TabStop = False
        Me._fraOperation_2.Visible = False
        '
        'mskAmountRePay
        '
        Me.mskAmountRePay.BackColor = System.Drawing.SystemColors.Window
        Me.mskAmountRePay.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskAmountRePay.FontSize = CType(10, Short)
        Me.mskAmountRePay.GAllowEmpty = False
        Me.mskAmountRePay.GEnabled = True
        Me.mskAmountRePay.Location = New System.Drawing.Point(189, 94)
        Me.mskAmountRePay.Name = "mskAmountRePay"
        Me.mskAmountRePay.Negative = False
        Me.mskAmountRePay.Size = New System.Drawing.Size(240, 23)
        Me.mskAmountRePay.TabIndex = 37
        Me.mskAmountRePay.ViewFormat = ""
        '
        'fraRepayCurrency
        '
        Me.fraRepayCurrency.BackColor = System.Drawing.SystemColors.Control
        Me.fraRepayCurrency.Controls.Add(Me.lblRepayCurrency)
        Me.fraRepayCurrency.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraRepayCurrency.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraRepayCurrency.Location = New System.Drawing.Point(497, 78)
        Me.fraRepayCurrency.Name = "fraRepayCurrency"
        Me.fraRepayCurrency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraRepayCurrency.Size = New System.Drawing.Size(133, 50)
        Me.fraRepayCurrency.TabIndex = 58
        Me.fraRepayCurrency.TabStop = False
        Me.fraRepayCurrency.Text = "Devise"
        Me.fraRepayCurrency.Visible = False
        '
        'lblRepayCurrency
        '
        Me.lblRepayCurrency.AutoSize = True
        Me.lblRepayCurrency.BackColor = System.Drawing.SystemColors.Control
        Me.lblRepayCurrency.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRepayCurrency.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRepayCurrency.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRepayCurrency.Location = New System.Drawing.Point(64, 24)
        Me.lblRepayCurrency.Name = "lblRepayCurrency"
        Me.lblRepayCurrency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRepayCurrency.Size = New System.Drawing.Size(72, 16)
        Me.lblRepayCurrency.TabIndex = 59
        Me.lblRepayCurrency.Text = "0,00 FRF"
        Me.lblRepayCurrency.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboRePaymentTypeCode
        '
        Me.cboRePaymentTypeCode.BackColor = System.Drawing.SystemColors.Window
        Me.cboRePaymentTypeCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboRePaymentTypeCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRePaymentTypeCode.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboRePaymentTypeCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboRePaymentTypeCode.Location = New System.Drawing.Point(190, 59)
        Me.cboRePaymentTypeCode.Name = "cboRePaymentTypeCode"
        Me.cboRePaymentTypeCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboRePaymentTypeCode.Size = New System.Drawing.Size(295, 24)
        Me.cboRePaymentTypeCode.TabIndex = 56
        Me.cboRePaymentTypeCode.Visible = False
        '
        'cboRePaymentType
        '
        Me.cboRePaymentType.BackColor = System.Drawing.SystemColors.Window
        Me.cboRePaymentType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboRePaymentType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRePaymentType.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboRePaymentType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboRePaymentType.Location = New System.Drawing.Point(192, 30)
        Me.cboRePaymentType.Name = "cboRePaymentType"
        Me.cboRePaymentType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboRePaymentType.Size = New System.Drawing.Size(295, 24)
        Me.cboRePaymentType.TabIndex = 35
        '
        'lblRepaymentType
        '
        Me.lblRepaymentType.BackColor = System.Drawing.SystemColors.Control
        Me.lblRepaymentType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRepaymentType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRepaymentType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRepaymentType.Location = New System.Drawing.Point(24, 34)
        Me.lblRepaymentType.Name = "lblRepaymentType"
        Me.lblRepaymentType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRepaymentType.Size = New System.Drawing.Size(165, 25)
        Me.lblRepaymentType.TabIndex = 34
        Me.lblRepaymentType.Text = "Mode de &remboursement :"
        '
        'lblAmountRType
        '
        Me.lblAmountRType.AutoSize = True
        Me.lblAmountRType.BackColor = System.Drawing.SystemColors.Control
        Me.lblAmountRType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAmountRType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAmountRType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAmountRType.Location = New System.Drawing.Point(26, 96)
        Me.lblAmountRType.Name = "lblAmountRType"
        Me.lblAmountRType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAmountRType.Size = New System.Drawing.Size(63, 16)
        Me.lblAmountRType.TabIndex = 36
        Me.lblAmountRType.Text = "&Montant :"
        '
        'fraKeyboard
        '
        Me.fraKeyboard.BackColor = System.Drawing.SystemColors.Control
        Me.fraKeyboard.Controls.Add(Me._cmdShiftF_112)
        Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_112)
        Me.fraKeyboard.Controls.Add(Me._cmdAltF_112)
        Me.fraKeyboard.Controls.Add(Me._cmdF_114)
        Me.fraKeyboard.Controls.Add(Me._cmdF_115)
        Me.fraKeyboard.Controls.Add(Me._cmdF_116)
        Me.fraKeyboard.Controls.Add(Me._cmdF_117)
        Me.fraKeyboard.Controls.Add(Me._cmdF_118)
        Me.fraKeyboard.Controls.Add(Me._cmdF_119)
        Me.fraKeyboard.Controls.Add(Me._cmdF_120)
        Me.fraKeyboard.Controls.Add(Me._cmdF_121)
        Me.fraKeyboard.Controls.Add(Me._cmdF_122)
        Me.fraKeyboard.Controls.Add(Me._cmdF_123)
        Me.fraKeyboard.Controls.Add(Me._cmdShiftF_113)
        Me.fraKeyboard.Controls.Add(Me._cmdShiftF_114)
        Me.fraKeyboard.Controls.Add(Me._cmdShiftF_115)
        Me.fraKeyboard.Controls.Add(Me._cmdShiftF_116)
        Me.fraKeyboard.Controls.Add(Me._cmdShiftF_117)
        Me.fraKeyboard.Controls.Add(Me._cmdShiftF_118)
        Me.fraKeyboard.Controls.Add(Me._cmdShiftF_119)
        Me.fraKeyboard.Controls.Add(Me._cmdShiftF_120)
        Me.fraKeyboard.Controls.Add(Me._cmdShiftF_121)
        Me.fraKeyboard.Controls.Add(Me._cmdShiftF_122)
        Me.fraKeyboard.Controls.Add(Me._cmdShiftF_123)
        Me.fraKeyboard.Controls.Add(Me._cmdAltF_114)
        Me.fraKeyboard.Controls.Add(Me._cmdAltF_115)
        Me.fraKeyboard.Controls.Add(Me._cmdAltF_116)
        Me.fraKeyboard.Controls.Add(Me._cmdAltF_117)
        Me.fraKeyboard.Controls.Add(Me._cmdAltF_118)
        Me.fraKeyboard.Controls.Add(Me._cmdAltF_119)
        Me.fraKeyboard.Controls.Add(Me._cmdAltF_120)
        Me.fraKeyboard.Controls.Add(Me._cmdAltF_121)
        Me.fraKeyboard.Controls.Add(Me._cmdAltF_122)
        Me.fraKeyboard.Controls.Add(Me._cmdAltF_123)
        Me.fraKeyboard.Controls.Add(Me._cmdF_113)
        Me.fraKeyboard.Controls.Add(Me._cmdF_112)
        Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_113)
        Me.fraKeyboard.Controls.Add(Me._cmdAltF_113)
        Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_115)
        Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_116)
        Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_117)
        Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_118)
        Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_119)
        Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_120)
        Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_121)
        Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_122)
        Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_123)
        Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_114)
        Me.fraKeyboard.Controls.Add(Me.lblShift)
        Me.fraKeyboard.Controls.Add(Me.lblCtrl)
        Me.fraKeyboard.Controls.Add(Me.lblAlt)
        Me.fraKeyboard.Controls.Add(Me._lblTapesF_0)
        Me.fraKeyboard.Controls.Add(Me._lblTapesF_1)
        Me.fraKeyboard.Controls.Add(Me._lblTapesF_2)
        Me.fraKeyboard.Controls.Add(Me._lblTapesF_3)
        Me.fraKeyboard.Controls.Add(Me._lblTapesF_4)
        Me.fraKeyboard.Controls.Add(Me._lblTapesF_5)
        Me.fraKeyboard.Controls.Add(Me._lblTapesF_6)
        Me.fraKeyboard.Controls.Add(Me._lblTapesF_7)
        Me.fraKeyboard.Controls.Add(Me._lblTapesF_8)
        Me.fraKeyboard.Controls.Add(Me._lblTapesF_9)
        Me.fraKeyboard.Controls.Add(Me._lblTapesF_10)
        Me.fraKeyboard.Controls.Add(Me._lblTapesF_11)
        Me.fraKeyboard.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraKeyboard.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraKeyboard.Location = New System.Drawing.Point(4, 356)
        Me.fraKeyboard.Name = "fraKeyboard"
        Me.fraKeyboard.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraKeyboard.Size = New System.Drawing.Size(789, 177)
        Me.fraKeyboard.TabIndex = 62
        Me.fraKeyboard.TabStop = False
        Me.fraKeyboard.Visible = False
        '
        '_cmdShiftF_112
        '
        Me._cmdShiftF_112.BackColor = System.Drawing.SystemColors.Control
        Me._cmdShiftF_112.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdShiftF_112.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdShiftF_112.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdShiftF.SetIndex(Me._cmdShiftF_112, CType(112, Short))
        Me._cmdShiftF_112.Location = New System.Drawing.Point(51, 67)
        Me._cmdShiftF_112.Name = "_cmdShiftF_112"
        Me._cmdShiftF_112.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdShiftF_112.Size = New System.Drawing.Size(53, 33)
        Me._cmdShiftF_112.TabIndex = 77
        Me._cmdShiftF_112.TabStop = False
        Me._cmdShiftF_112.UseVisualStyleBackColor = False
        '
        '_cmdCtrlF_112
        '
        Me._cmdCtrlF_112.BackColor = System.Drawing.SystemColors.Control
        Me._cmdCtrlF_112.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdCtrlF_112.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdCtrlF_112.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_112, CType(112, Short))
        Me._cmdCtrlF_112.Location = New System.Drawing.Point(51, 103)
        Me._cmdCtrlF_112.Name = "_cmdCtrlF_112"
        Me._cmdCtrlF_112.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdCtrlF_112.Size = New System.Drawing.Size(53, 33)
        Me._cmdCtrlF_112.TabIndex = 90
        Me._cmdCtrlF_112.TabStop = False
        Me._cmdCtrlF_112.UseVisualStyleBackColor = False
        '
        '_cmdAltF_112
        '
        Me._cmdAltF_112.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAltF_112.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAltF_112.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAltF_112.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAltF.SetIndex(Me._cmdAltF_112, CType(112, Short))
        Me._cmdAltF_112.Location = New System.Drawing.Point(51, 139)
        Me._cmdAltF_112.Name = "_cmdAltF_112"
        Me._cmdAltF_112.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAltF_112.Size = New System.Drawing.Size(53, 33)
        Me._cmdAltF_112.TabIndex = 103
        Me._cmdAltF_112.TabStop = False
        Me._cmdAltF_112.UseVisualStyleBackColor = False
        '
        '_cmdF_114
        '
        Me._cmdF_114.BackColor = System.Drawing.SystemColors.Control
        Me._cmdF_114.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdF_114.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdF_114.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdF.SetIndex(Me._cmdF_114, CType(114, Short))
        Me._cmdF_114.Location = New System.Drawing.Point(163, 31)
        Me._cmdF_114.Name = "_cmdF_114"
        Me._cmdF_114.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdF_114.Size = New System.Drawing.Size(53, 33)
        Me._cmdF_114.TabIndex = 66
        Me._cmdF_114.TabStop = False
        Me._cmdF_114.UseVisualStyleBackColor = False
        '
        '_cmdF_115
        '
        Me._cmdF_115.BackColor = System.Drawing.SystemColors.Control
        Me._cmdF_115.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdF_115.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdF_115.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdF.SetIndex(Me._cmdF_115, CType(115, Short))
        Me._cmdF_115.Location = New System.Drawing.Point(219, 31)
        Me._cmdF_115.Name = "_cmdF_115"
        Me._cmdF_115.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdF_115.Size = New System.Drawing.Size(53, 33)
        Me._cmdF_115.TabIndex = 67
        Me._cmdF_115.TabStop = False
        Me._cmdF_115.UseVisualStyleBackColor = False
        '
        '_cmdF_116
        '
        Me._cmdF_116.BackColor = System.Drawing.SystemColors.Control
        Me._cmdF_116.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdF_116.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdF_116.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdF.SetIndex(Me._cmdF_116, CType(116, Short))
        Me._cmdF_116.Location = New System.Drawing.Point(275, 31)
        Me._cmdF_116.Name = "_cmdF_116"
        Me._cmdF_116.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdF_116.Size = New System.Drawing.Size(53, 33)
        Me._cmdF_116.TabIndex = 68
        Me._cmdF_116.TabStop = False
        Me._cmdF_116.UseVisualStyleBackColor = False
        '
        '_cmdF_117
        '
        Me._cmdF_117.BackColor = System.Drawing.SystemColors.Control
        Me._cmdF_117.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdF_117.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdF_117.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdF.SetIndex(Me._cmdF_117, CType(117, Short))
        Me._cmdF_117.Location = New System.Drawing.Point(331, 31)
        Me._cmdF_117.Name = "_cmdF_117"
        Me._cmdF_117.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdF_117.Size = New System.Drawing.Size(53, 33)
        Me._cmdF_117.TabIndex = 69
        Me._cmdF_117.TabStop = False
        Me._cmdF_117.UseVisualStyleBackColor = False
        '
        '_cmdF_118
        '
        Me._cmdF_118.BackColor = System.Drawing.SystemColors.Control
        Me._cmdF_118.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdF_118.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdF_118.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdF.SetIndex(Me._cmdF_118, CType(118, Short))
        Me._cmdF_118.Location = New System.Drawing.Point(387, 31)
        Me._cmdF_118.Name = "_cmdF_118"
        Me._cmdF_118.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdF_118.Size = New System.Drawing.Size(53, 33)
        Me._cmdF_118.TabIndex = 70
        Me._cmdF_118.TabStop = False
        Me._cmdF_118.UseVisualStyleBackColor = False
        '
        '_cmdF_119
        '
        Me._cmdF_119.BackColor = System.Drawing.SystemColors.Control
        Me._cmdF_119.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdF_119.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdF_119.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdF.SetIndex(Me._cmdF_119, CType(119, Short))
        Me._cmdF_119.Location = New System.Drawing.Point(443, 31)
        Me._cmdF_119.Name = "_cmdF_119"
        Me._cmdF_119.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdF_119.Size = New System.Drawing.Size(53, 33)
        Me._cmdF_119.TabIndex = 71
        Me._cmdF_119.TabStop = False
        Me._cmdF_119.UseVisualStyleBackColor = False
        '
        '_cmdF_120
        '
        Me._cmdF_120.BackColor = System.Drawing.Color.White
        Me._cmdF_120.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdF_120.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdF_120.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdF.SetIndex(Me._cmdF_120, CType(120, Short))
        Me._cmdF_120.Location = New System.Drawing.Point(499, 31)
        Me._cmdF_120.Name = "_cmdF_120"
        Me._cmdF_120.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdF_120.Size = New System.Drawing.Size(53, 33)
        Me._cmdF_120.TabIndex = 72
        Me._cmdF_120.TabStop = False
        Me._cmdF_120.UseVisualStyleBackColor = False
        '
        '_cmdF_121
        '
        Me._cmdF_121.BackColor = System.Drawing.SystemColors.Control
        Me._cmdF_121.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdF_121.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdF_121.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdF.SetIndex(Me._cmdF_121, CType(121, Short))
        Me._cmdF_121.Location = New System.Drawing.Point(555, 31)
        Me._cmdF_121.Name = "_cmdF_121"
        Me._cmdF_121.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdF_121.Size = New System.Drawing.Size(53, 33)
        Me._cmdF_121.TabIndex = 73
        Me._cmdF_121.TabStop = False
        Me._cmdF_121.UseVisualStyleBackColor = False
        '
        '_cmdF_122
        '
        Me._cmdF_122.BackColor = System.Drawing.SystemColors.Control
        Me._cmdF_122.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdF_122.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdF_122.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdF.SetIndex(Me._cmdF_122, CType(122, Short))
        Me._cmdF_122.Location = New System.Drawing.Point(611, 31)
        Me._cmdF_122.Name = "_cmdF_122"
        Me._cmdF_122.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdF_122.Size = New System.Drawing.Size(53, 33)
        Me._cmdF_122.TabIndex = 74
        Me._cmdF_122.TabStop = False
        Me._cmdF_122.UseVisualStyleBackColor = False
        '
        '_cmdF_123
        '
        Me._cmdF_123.BackColor = System.Drawing.SystemColors.Control
        Me._cmdF_123.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdF_123.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdF_123.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdF.SetIndex(Me._cmdF_123, CType(123, Short))
        Me._cmdF_123.Location = New System.Drawing.Point(667, 31)
        Me._cmdF_123.Name = "_cmdF_123"
        Me._cmdF_123.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdF_123.Size = New System.Drawing.Size(53, 33)
        Me._cmdF_123.TabIndex = 75
        Me._cmdF_123.TabStop = False
        Me._cmdF_123.UseVisualStyleBackColor = False
        '
        '_cmdShiftF_113
        '
        Me._cmdShiftF_113.BackColor = System.Drawing.SystemColors.Control
        Me._cmdShiftF_113.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdShiftF_113.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdShiftF_113.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdShiftF.SetIndex(Me._cmdShiftF_113, CType(113, Short))
        Me._cmdShiftF_113.Location = New System.Drawing.Point(107, 67)
        Me._cmdShiftF_113.Name = "_cmdShiftF_113"
        Me._cmdShiftF_113.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdShiftF_113.Size = New System.Drawing.Size(53, 33)
        Me._cmdShiftF_113.TabIndex = 78
        Me._cmdShiftF_113.TabStop = False
        Me._cmdShiftF_113.UseVisualStyleBackColor = False
        '
        '_cmdShiftF_114
        '
        Me._cmdShiftF_114.BackColor = System.Drawing.SystemColors.Control
        Me._cmdShiftF_114.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdShiftF_114.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdShiftF_114.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdShiftF.SetIndex(Me._cmdShiftF_114, CType(114, Short))
        Me._cmdShiftF_114.Location = New System.Drawing.Point(163, 67)
        Me._cmdShiftF_114.Name = "_cmdShiftF_114"
        Me._cmdShiftF_114.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdShiftF_114.Size = New System.Drawing.Size(53, 33)
        Me._cmdShiftF_114.TabIndex = 79
        Me._cmdShiftF_114.TabStop = False
        Me._cmdShiftF_114.UseVisualStyleBackColor = False
        '
        '_cmdShiftF_115
        '
        Me._cmdShiftF_115.BackColor = System.Drawing.SystemColors.Control
        Me._cmdShiftF_115.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdShiftF_115.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdShiftF_115.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdShiftF.SetIndex(Me._cmdShiftF_115, CType(115, Short))
        Me._cmdShiftF_115.Location = New System.Drawing.Point(219, 67)
        Me._cmdShiftF_115.Name = "_cmdShiftF_115"
        Me._cmdShiftF_115.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdShiftF_115.Size = New System.Drawing.Size(53, 33)
        Me._cmdShiftF_115.TabIndex = 80
        Me._cmdShiftF_115.TabStop = False
        Me._cmdShiftF_115.UseVisualStyleBackColor = False
        '
        '_cmdShiftF_116
        '
        Me._cmdShiftF_116.BackColor = System.Drawing.SystemColors.Control
        Me._cmdShiftF_116.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdShiftF_116.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdShiftF_116.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdShiftF.SetIndex(Me._cmdShiftF_116, CType(116, Short))
        Me._cmdShiftF_116.Location = New System.Drawing.Point(275, 67)
        Me._cmdShiftF_116.Name = "_cmdShiftF_116"
        Me._cmdShiftF_116.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdShiftF_116.Size = New System.Drawing.Size(53, 33)
        Me._cmdShiftF_116.TabIndex = 81
        Me._cmdShiftF_116.TabStop = False
        Me._cmdShiftF_116.UseVisualStyleBackColor = False
        '
        '_cmdShiftF_117
        '
        Me._cmdShiftF_117.BackColor = System.Drawing.SystemColors.Control
        Me._cmdShiftF_117.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdShiftF_117.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdShiftF_117.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdShiftF.SetIndex(Me._cmdShiftF_117, CType(117, Short))
        Me._cmdShiftF_117.Location = New System.Drawing.Point(331, 67)
        Me._cmdShiftF_117.Name = "_cmdShiftF_117"
        Me._cmdShiftF_117.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdShiftF_117.Size = New System.Drawing.Size(53, 33)
        Me._cmdShiftF_117.TabIndex = 82
        Me._cmdShiftF_117.TabStop = False
        Me._cmdShiftF_117.UseVisualStyleBackColor = False
        '
        '_cmdShiftF_118
        '
        Me._cmdShiftF_118.BackColor = System.Drawing.SystemColors.Control
        Me._cmdShiftF_118.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdShiftF_118.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdShiftF_118.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdShiftF.SetIndex(Me._cmdShiftF_118, CType(118, Short))
        Me._cmdShiftF_118.Location = New System.Drawing.Point(387, 67)
        Me._cmdShiftF_118.Name = "_cmdShiftF_118"
        Me._cmdShiftF_118.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdShiftF_118.Size = New System.Drawing.Size(53, 33)
        Me._cmdShiftF_118.TabIndex = 83
        Me._cmdShiftF_118.TabStop = False
        Me._cmdShiftF_118.UseVisualStyleBackColor = False
        '
        '_cmdShiftF_119
        '
        Me._cmdShiftF_119.BackColor = System.Drawing.SystemColors.Control
        Me._cmdShiftF_119.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdShiftF_119.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdShiftF_119.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdShiftF.SetIndex(Me._cmdShiftF_119, CType(119, Short))
        Me._cmdShiftF_119.Location = New System.Drawing.Point(443, 67)
        Me._cmdShiftF_119.Name = "_cmdShiftF_119"
        Me._cmdShiftF_119.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdShiftF_119.Size = New System.Drawing.Size(53, 33)
        Me._cmdShiftF_119.TabIndex = 84
        Me._cmdShiftF_119.TabStop = False
        Me._cmdShiftF_119.UseVisualStyleBackColor = False
        '
        '_cmdShiftF_120
        '
        Me._cmdShiftF_120.BackColor = System.Drawing.SystemColors.Control
        Me._cmdShiftF_120.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdShiftF_120.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdShiftF_120.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdShiftF.SetIndex(Me._cmdShiftF_120, CType(120, Short))
        Me._cmdShiftF_120.Location = New System.Drawing.Point(499, 67)
        Me._cmdShiftF_120.Name = "_cmdShiftF_120"
        Me._cmdShiftF_120.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdShiftF_120.Size = New System.Drawing.Size(53, 33)
        Me._cmdShiftF_120.TabIndex = 85
        Me._cmdShiftF_120.TabStop = False
        Me._cmdShiftF_120.UseVisualStyleBackColor = False
        '
        '_cmdShiftF_121
        '
        Me._cmdShiftF_121.BackColor = System.Drawing.SystemColors.Control
        Me._cmdShiftF_121.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdShiftF_121.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdShiftF_121.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdShiftF.SetIndex(Me._cmdShiftF_121, CType(121, Short))
        Me._cmdShiftF_121.Location = New System.Drawing.Point(555, 67)
        Me._cmdShiftF_121.Name = "_cmdShiftF_121"
        Me._cmdShiftF_121.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdShiftF_121.Size = New System.Drawing.Size(53, 33)
        Me._cmdShiftF_121.TabIndex = 86
        Me._cmdShiftF_121.TabStop = False
        Me._cmdShiftF_121.UseVisualStyleBackColor = False
        '
        '_cmdShiftF_122
        '
        Me._cmdShiftF_122.BackColor = System.Drawing.SystemColors.Control
        Me._cmdShiftF_122.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdShiftF_122.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdShiftF_122.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdShiftF.SetIndex(Me._cmdShiftF_122, CType(122, Short))
        Me._cmdShiftF_122.Location = New System.Drawing.Point(611, 67)
        Me._cmdShiftF_122.Name = "_cmdShiftF_122"
        Me._cmdShiftF_122.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdShiftF_122.Size = New System.Drawing.Size(53, 33)
        Me._cmdShiftF_122.TabIndex = 87
        Me._cmdShiftF_122.TabStop = False
        Me._cmdShiftF_122.UseVisualStyleBackColor = False
        '
        '_cmdShiftF_123
        '
        Me._cmdShiftF_123.BackColor = System.Drawing.SystemColors.Control
        Me._cmdShiftF_123.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdShiftF_123.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdShiftF_123.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdShiftF.SetIndex(Me._cmdShiftF_123, CType(123, Short))
        Me._cmdShiftF_123.Location = New System.Drawing.Point(667, 67)
        Me._cmdShiftF_123.Name = "_cmdShiftF_123"
        Me._cmdShiftF_123.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdShiftF_123.Size = New System.Drawing.Size(53, 33)
        Me._cmdShiftF_123.TabIndex = 88
        Me._cmdShiftF_123.TabStop = False
        Me._cmdShiftF_123.UseVisualStyleBackColor = False
        '
        '_cmdAltF_114
        '
        Me._cmdAltF_114.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAltF_114.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAltF_114.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAltF_114.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAltF.SetIndex(Me._cmdAltF_114, CType(114, Short))
        Me._cmdAltF_114.Location = New System.Drawing.Point(163, 139)
        Me._cmdAltF_114.Name = "_cmdAltF_114"
        Me._cmdAltF_114.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAltF_114.Size = New System.Drawing.Size(53, 33)
        Me._cmdAltF_114.TabIndex = 105
        Me._cmdAltF_114.TabStop = False
        Me._cmdAltF_114.UseVisualStyleBackColor = False
        '
        '_cmdAltF_115
        '
        Me._cmdAltF_115.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAltF_115.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAltF_115.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAltF_115.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAltF.SetIndex(Me._cmdAltF_115, CType(115, Short))
        Me._cmdAltF_115.Location = New System.Drawing.Point(219, 139)
        Me._cmdAltF_115.Name = "_cmdAltF_115"
        Me._cmdAltF_115.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAltF_115.Size = New System.Drawing.Size(53, 33)
        Me._cmdAltF_115.TabIndex = 106
        Me._cmdAltF_115.TabStop = False
        Me._cmdAltF_115.UseVisualStyleBackColor = False
        '
        '_cmdAltF_116
        '
        Me._cmdAltF_116.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAltF_116.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAltF_116.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAltF_116.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAltF.SetIndex(Me._cmdAltF_116, CType(116, Short))
        Me._cmdAltF_116.Location = New System.Drawing.Point(275, 139)
        Me._cmdAltF_116.Name = "_cmdAltF_116"
        Me._cmdAltF_116.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAltF_116.Size = New System.Drawing.Size(53, 33)
        Me._cmdAltF_116.TabIndex = 107
        Me._cmdAltF_116.TabStop = False
        Me._cmdAltF_116.UseVisualStyleBackColor = False
        '
        '_cmdAltF_117
        '
        Me._cmdAltF_117.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAltF_117.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAltF_117.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAltF_117.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAltF.SetIndex(Me._cmdAltF_117, CType(117, Short))
        Me._cmdAltF_117.Location = New System.Drawing.Point(331, 139)
        Me._cmdAltF_117.Name = "_cmdAltF_117"
        Me._cmdAltF_117.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAltF_117.Size = New System.Drawing.Size(53, 33)
        Me._cmdAltF_117.TabIndex = 108
        Me._cmdAltF_117.TabStop = False
        Me._cmdAltF_117.UseVisualStyleBackColor = False
        '
        '_cmdAltF_118
        '
        Me._cmdAltF_118.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAltF_118.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAltF_118.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAltF_118.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAltF.SetIndex(Me._cmdAltF_118, CType(118, Short))
        Me._cmdAltF_118.Location = New System.Drawing.Point(387, 139)
        Me._cmdAltF_118.Name = "_cmdAltF_118"
        Me._cmdAltF_118.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAltF_118.Size = New System.Drawing.Size(53, 33)
        Me._cmdAltF_118.TabIndex = 109
        Me._cmdAltF_118.TabStop = False
        Me._cmdAltF_118.UseVisualStyleBackColor = False
        '
        '_cmdAltF_119
        '
        Me._cmdAltF_119.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAltF_119.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAltF_119.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAltF_119.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAltF.SetIndex(Me._cmdAltF_119, CType(119, Short))
        Me._cmdAltF_119.Location = New System.Drawing.Point(443, 139)
        Me._cmdAltF_119.Name = "_cmdAltF_119"
        Me._cmdAltF_119.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAltF_119.Size = New System.Drawing.Size(53, 33)
        Me._cmdAltF_119.TabIndex = 110
        Me._cmdAltF_119.TabStop = False
        Me._cmdAltF_119.UseVisualStyleBackColor = False
        '
        '_cmdAltF_120
        '
        Me._cmdAltF_120.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAltF_120.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAltF_120.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAltF_120.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAltF.SetIndex(Me._cmdAltF_120, CType(120, Short))
        Me._cmdAltF_120.Location = New System.Drawing.Point(499, 139)
        Me._cmdAltF_120.Name = "_cmdAltF_120"
        Me._cmdAltF_120.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAltF_120.Size = New System.Drawing.Size(53, 33)
        Me._cmdAltF_120.TabIndex = 111
        Me._cmdAltF_120.TabStop = False
        Me._cmdAltF_120.UseVisualStyleBackColor = False
        '
        '_cmdAltF_121
        '
        Me._cmdAltF_121.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAltF_121.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAltF_121.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAltF_121.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAltF.SetIndex(Me._cmdAltF_121, CType(121, Short))
        Me._cmdAltF_121.Location = New System.Drawing.Point(555, 139)
        Me._cmdAltF_121.Name = "_cmdAltF_121"
        Me._cmdAltF_121.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAltF_121.Size = New System.Drawing.Size(53, 33)
        Me._cmdAltF_121.TabIndex = 112
        Me._cmdAltF_121.TabStop = False
        Me._cmdAltF_121.UseVisualStyleBackColor = False
        '
        '_cmdAltF_122
        '
        Me._cmdAltF_122.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAltF_122.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAltF_122.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAltF_122.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAltF.SetIndex(Me._cmdAltF_122, CType(122, Short))
        Me._cmdAltF_122.Location = New System.Drawing.Point(611, 139)
        Me._cmdAltF_122.Name = "_cmdAltF_122"
        Me._cmdAltF_122.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAltF_122.Size = New System.Drawing.Size(53, 33)
        Me._cmdAltF_122.TabIndex = 113
        Me._cmdAltF_122.TabStop = False
        Me._cmdAltF_122.UseVisualStyleBackColor = False
        '
        '_cmdAltF_123
        '
        Me._cmdAltF_123.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAltF_123.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAltF_123.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAltF_123.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAltF.SetIndex(Me._cmdAltF_123, CType(123, Short))
        Me._cmdAltF_123.Location = New System.Drawing.Point(667, 139)
        Me._cmdAltF_123.Name = "_cmdAltF_123"
        Me._cmdAltF_123.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAltF_123.Size = New System.Drawing.Size(53, 33)
        Me._cmdAltF_123.TabIndex = 114
        Me._cmdAltF_123.TabStop = False
        Me._cmdAltF_123.UseVisualStyleBackColor = False
        '
        '_cmdF_113
        '
        Me._cmdF_113.BackColor = System.Drawing.SystemColors.Control
        Me._cmdF_113.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdF_113.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdF_113.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdF.SetIndex(Me._cmdF_113, CType(113, Short))
        Me._cmdF_113.Location = New System.Drawing.Point(107, 31)
        Me._cmdF_113.Name = "_cmdF_113"
        Me._cmdF_113.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdF_113.Size = New System.Drawing.Size(53, 33)
        Me._cmdF_113.TabIndex = 65
        Me._cmdF_113.TabStop = False
        Me._cmdF_113.UseVisualStyleBackColor = False
        '
        '_cmdF_112
        '
        Me._cmdF_112.BackColor = System.Drawing.SystemColors.Control
        Me._cmdF_112.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdF_112.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdF_112.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdF.SetIndex(Me._cmdF_112, CType(112, Short))
        Me._cmdF_112.Location = New System.Drawing.Point(51, 31)
        Me._cmdF_112.Name = "_cmdF_112"
        Me._cmdF_112.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdF_112.Size = New System.Drawing.Size(53, 33)
        Me._cmdF_112.TabIndex = 64
        Me._cmdF_112.TabStop = False
        Me._cmdF_112.UseVisualStyleBackColor = False
        '
        '_cmdCtrlF_113
        '
        Me._cmdCtrlF_113.BackColor = System.Drawing.SystemColors.Control
        Me._cmdCtrlF_113.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdCtrlF_113.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdCtrlF_113.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_113, CType(113, Short))
        Me._cmdCtrlF_113.Location = New System.Drawing.Point(107, 103)
        Me._cmdCtrlF_113.Name = "_cmdCtrlF_113"
        Me._cmdCtrlF_113.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdCtrlF_113.Size = New System.Drawing.Size(53, 33)
        Me._cmdCtrlF_113.TabIndex = 91
        Me._cmdCtrlF_113.TabStop = False
        Me._cmdCtrlF_113.UseVisualStyleBackColor = False
        '
        '_cmdAltF_113
        '
        Me._cmdAltF_113.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAltF_113.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAltF_113.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAltF_113.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAltF.SetIndex(Me._cmdAltF_113, CType(113, Short))
        Me._cmdAltF_113.Location = New System.Drawing.Point(107, 139)
        Me._cmdAltF_113.Name = "_cmdAltF_113"
        Me._cmdAltF_113.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAltF_113.Size = New System.Drawing.Size(53, 33)
        Me._cmdAltF_113.TabIndex = 104
        Me._cmdAltF_113.TabStop = False
        Me._cmdAltF_113.UseVisualStyleBackColor = False
        '
        '_cmdCtrlF_115
        '
        Me._cmdCtrlF_115.BackColor = System.Drawing.SystemColors.Control
        Me._cmdCtrlF_115.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdCtrlF_115.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdCtrlF_115.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_115, CType(115, Short))
        Me._cmdCtrlF_115.Location = New System.Drawing.Point(219, 103)
        Me._cmdCtrlF_115.Name = "_cmdCtrlF_115"
        Me._cmdCtrlF_115.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdCtrlF_115.Size = New System.Drawing.Size(53, 33)
        Me._cmdCtrlF_115.TabIndex = 93
        Me._cmdCtrlF_115.TabStop = False
        Me._cmdCtrlF_115.UseVisualStyleBackColor = False
        '
        '_cmdCtrlF_116
        '
        Me._cmdCtrlF_116.BackColor = System.Drawing.SystemColors.Control
        Me._cmdCtrlF_116.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdCtrlF_116.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdCtrlF_116.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_116, CType(116, Short))
        Me._cmdCtrlF_116.Location = New System.Drawing.Point(275, 103)
        Me._cmdCtrlF_116.Name = "_cmdCtrlF_116"
        Me._cmdCtrlF_116.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdCtrlF_116.Size = New System.Drawing.Size(53, 33)
        Me._cmdCtrlF_116.TabIndex = 94
        Me._cmdCtrlF_116.TabStop = False
        Me._cmdCtrlF_116.UseVisualStyleBackColor = False
        '
        '_cmdCtrlF_117
        '
        Me._cmdCtrlF_117.BackColor = System.Drawing.SystemColors.Control
        Me._cmdCtrlF_117.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdCtrlF_117.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdCtrlF_117.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_117, CType(117, Short))
        Me._cmdCtrlF_117.Location = New System.Drawing.Point(331, 103)
        Me._cmdCtrlF_117.Name = "_cmdCtrlF_117"
        Me._cmdCtrlF_117.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdCtrlF_117.Size = New System.Drawing.Size(53, 33)
        Me._cmdCtrlF_117.TabIndex = 95
        Me._cmdCtrlF_117.TabStop = False
        Me._cmdCtrlF_117.UseVisualStyleBackColor = False
        '
        '_cmdCtrlF_118
        '
        Me._cmdCtrlF_118.BackColor = System.Drawing.SystemColors.Control
        Me._cmdCtrlF_118.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdCtrlF_118.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdCtrlF_118.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_118, CType(118, Short))
        Me._cmdCtrlF_118.Location = New System.Drawing.Point(387, 103)
        Me._cmdCtrlF_118.Name = "_cmdCtrlF_118"
        Me._cmdCtrlF_118.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdCtrlF_118.Size = New System.Drawing.Size(53, 33)
        Me._cmdCtrlF_118.TabIndex = 96
        Me._cmdCtrlF_118.TabStop = False
        Me._cmdCtrlF_118.UseVisualStyleBackColor = False
        '
        '_cmdCtrlF_119
        '
        Me._cmdCtrlF_119.BackColor = System.Drawing.SystemColors.Control
        Me._cmdCtrlF_119.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdCtrlF_119.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdCtrlF_119.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_119, CType(119, Short))
        Me._cmdCtrlF_119.Location = New System.Drawing.Point(443, 103)
        Me._cmdCtrlF_119.Name = "_cmdCtrlF_119"
        Me._cmdCtrlF_119.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdCtrlF_119.Size = New System.Drawing.Size(53, 33)
        Me._cmdCtrlF_119.TabIndex = 97
        Me._cmdCtrlF_119.TabStop = False
        Me._cmdCtrlF_119.UseVisualStyleBackColor = False
        '
        '_cmdCtrlF_120
        '
        Me._cmdCtrlF_120.BackColor = System.Drawing.SystemColors.Control
        Me._cmdCtrlF_120.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdCtrlF_120.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdCtrlF_120.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_120, CType(120, Short))
        Me._cmdCtrlF_120.Location = New System.Drawing.Point(499, 103)
        Me._cmdCtrlF_120.Name = "_cmdCtrlF_120"
        Me._cmdCtrlF_120.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdCtrlF_120.Size = New System.Drawing.Size(53, 33)
        Me._cmdCtrlF_120.TabIndex = 98
        Me._cmdCtrlF_120.TabStop = False
        Me._cmdCtrlF_120.UseVisualStyleBackColor = False
        '
        '_cmdCtrlF_121
        '
        Me._cmdCtrlF_121.BackColor = System.Drawing.SystemColors.Control
        Me._cmdCtrlF_121.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdCtrlF_121.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdCtrlF_121.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_121, CType(121, Short))
        Me._cmdCtrlF_121.Location = New System.Drawing.Point(555, 103)
        Me._cmdCtrlF_121.Name = "_cmdCtrlF_121"
        Me._cmdCtrlF_121.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdCtrlF_121.Size = New System.Drawing.Size(53, 33)
        Me._cmdCtrlF_121.TabIndex = 99
        Me._cmdCtrlF_121.TabStop = False
        Me._cmdCtrlF_121.UseVisualStyleBackColor = False
        '
        '_cmdCtrlF_122
        '
        Me._cmdCtrlF_122.BackColor = System.Drawing.SystemColors.Control
        Me._cmdCtrlF_122.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdCtrlF_122.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdCtrlF_122.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_122, CType(122, Short))
        Me._cmdCtrlF_122.Location = New System.Drawing.Point(611, 103)
        Me._cmdCtrlF_122.Name = "_cmdCtrlF_122"
        Me._cmdCtrlF_122.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdCtrlF_122.Size = New System.Drawing.Size(53, 33)
        Me._cmdCtrlF_122.TabIndex = 100
        Me._cmdCtrlF_122.TabStop = False
        Me._cmdCtrlF_122.UseVisualStyleBackColor = False
        '
        '_cmdCtrlF_123
        '
        Me._cmdCtrlF_123.BackColor = System.Drawing.SystemColors.Control
        Me._cmdCtrlF_123.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdCtrlF_123.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdCtrlF_123.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_123, CType(123, Short))
        Me._cmdCtrlF_123.Location = New System.Drawing.Point(667, 103)
        Me._cmdCtrlF_123.Name = "_cmdCtrlF_123"
        Me._cmdCtrlF_123.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdCtrlF_123.Size = New System.Drawing.Size(53, 33)
        Me._cmdCtrlF_123.TabIndex = 101
        Me._cmdCtrlF_123.TabStop = False
        Me._cmdCtrlF_123.UseVisualStyleBackColor = False
        '
        '_cmdCtrlF_114
        '
        Me._cmdCtrlF_114.BackColor = System.Drawing.SystemColors.Control
        Me._cmdCtrlF_114.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdCtrlF_114.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdCtrlF_114.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_114, CType(114, Short))
        Me._cmdCtrlF_114.Location = New System.Drawing.Point(163, 103)
        Me._cmdCtrlF_114.Name = "_cmdCtrlF_114"
        Me._cmdCtrlF_114.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdCtrlF_114.Size = New System.Drawing.Size(53, 33)
        Me._cmdCtrlF_114.TabIndex = 92
        Me._cmdCtrlF_114.TabStop = False
        Me._cmdCtrlF_114.UseVisualStyleBackColor = False
        '
        'lblShift
        '
        Me.lblShift.AutoSize = True
        Me.lblShift.BackColor = System.Drawing.SystemColors.Control
        Me.lblShift.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblShift.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShift.ForeColor = System.Drawing.Color.Blue
        Me.lblShift.Location = New System.Drawing.Point(5, 76)
        Me.lblShift.Name = "lblShift"
        Me.lblShift.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblShift.Size = New System.Drawing.Size(43, 16)
        Me.lblShift.TabIndex = 76
        Me.lblShift.Text = "SHIFT"
        '
        'lblCtrl
        '
        Me.lblCtrl.AutoSize = True
        Me.lblCtrl.BackColor = System.Drawing.SystemColors.Control
        Me.lblCtrl.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCtrl.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCtrl.ForeColor = System.Drawing.Color.Blue
        Me.lblCtrl.Location = New System.Drawing.Point(5, 112)
        Me.lblCtrl.Name = "lblCtrl"
        Me.lblCtrl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCtrl.Size = New System.Drawing.Size(39, 16)
        Me.lblCtrl.TabIndex = 89
        Me.lblCtrl.Text = "CTRL"
        '
        'lblAlt
        '
        Me.lblAlt.AutoSize = True
        Me.lblAlt.BackColor = System.Drawing.SystemColors.Control
        Me.lblAlt.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAlt.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAlt.ForeColor = System.Drawing.Color.Blue
        Me.lblAlt.Location = New System.Drawing.Point(8, 148)
        Me.lblAlt.Name = "lblAlt"
        Me.lblAlt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAlt.Size = New System.Drawing.Size(32, 16)
        Me.lblAlt.TabIndex = 102
        Me.lblAlt.Text = "ALT"
        '
        '_lblTapesF_0
        '
        Me._lblTapesF_0.AutoSize = True
        Me._lblTapesF_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblTapesF_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblTapesF_0.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblTapesF_0.ForeColor = System.Drawing.Color.Blue
        Me.lblTapesF.SetIndex(Me._lblTapesF_0, CType(0, Short))
        Me._lblTapesF_0.Location = New System.Drawing.Point(69, 12)
        Me._lblTapesF_0.Name = "_lblTapesF_0"
        Me._lblTapesF_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblTapesF_0.Size = New System.Drawing.Size(22, 16)
        Me._lblTapesF_0.TabIndex = 63
        Me._lblTapesF_0.Text = "F1"
        '
        '_lblTapesF_1
        '
        Me._lblTapesF_1.AutoSize = True
        Me._lblTapesF_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblTapesF_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblTapesF_1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblTapesF_1.ForeColor = System.Drawing.Color.Blue
        Me.lblTapesF.SetIndex(Me._lblTapesF_1, CType(1, Short))
        Me._lblTapesF_1.Location = New System.Drawing.Point(124, 12)
        Me._lblTapesF_1.Name = "_lblTapesF_1"
        Me._lblTapesF_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblTapesF_1.Size = New System.Drawing.Size(22, 16)
        Me._lblTapesF_1.TabIndex = 115
        Me._lblTapesF_1.Text = "F2"
        '
        '_lblTapesF_2
        '
        Me._lblTapesF_2.AutoSize = True
        Me._lblTapesF_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblTapesF_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblTapesF_2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblTapesF_2.ForeColor = System.Drawing.Color.Blue
        Me.lblTapesF.SetIndex(Me._lblTapesF_2, CType(2, Short))
        Me._lblTapesF_2.Location = New System.Drawing.Point(181, 12)
        Me._lblTapesF_2.Name = "_lblTapesF_2"
        Me._lblTapesF_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblTapesF_2.Size = New System.Drawing.Size(22, 16)
        Me._lblTapesF_2.TabIndex = 116
        Me._lblTapesF_2.Text = "F3"
        '
        '_lblTapesF_3
        '
        Me._lblTapesF_3.AutoSize = True
        Me._lblTapesF_3.BackColor = System.Drawing.SystemColors.Control
        Me._lblTapesF_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblTapesF_3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblTapesF_3.ForeColor = System.Drawing.Color.Blue
        Me.lblTapesF.SetIndex(Me._lblTapesF_3, CType(3, Short))
        Me._lblTapesF_3.Location = New System.Drawing.Point(235, 12)
        Me._lblTapesF_3.Name = "_lblTapesF_3"
        Me._lblTapesF_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblTapesF_3.Size = New System.Drawing.Size(22, 16)
        Me._lblTapesF_3.TabIndex = 117
        Me._lblTapesF_3.Text = "F4"
        '
        '_lblTapesF_4
        '
        Me._lblTapesF_4.AutoSize = True
        Me._lblTapesF_4.BackColor = System.Drawing.SystemColors.Control
        Me._lblTapesF_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblTapesF_4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblTapesF_4.ForeColor = System.Drawing.Color.Blue
        Me.lblTapesF.SetIndex(Me._lblTapesF_4, CType(4, Short))
        Me._lblTapesF_4.Location = New System.Drawing.Point(290, 12)
        Me._lblTapesF_4.Name = "_lblTapesF_4"
        Me._lblTapesF_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblTapesF_4.Size = New System.Drawing.Size(22, 16)
        Me._lblTapesF_4.TabIndex = 118
        Me._lblTapesF_4.Text = "F5"
        '
        '_lblTapesF_5
        '
        Me._lblTapesF_5.AutoSize = True
        Me._lblTapesF_5.BackColor = System.Drawing.SystemColors.Control
        Me._lblTapesF_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblTapesF_5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblTapesF_5.ForeColor = System.Drawing.Color.Blue
        Me.lblTapesF.SetIndex(Me._lblTapesF_5, CType(5, Short))
        Me._lblTapesF_5.Location = New System.Drawing.Point(345, 12)
        Me._lblTapesF_5.Name = "_lblTapesF_5"
        Me._lblTapesF_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblTapesF_5.Size = New System.Drawing.Size(22, 16)
        Me._lblTapesF_5.TabIndex = 125
        Me._lblTapesF_5.Text = "F6"
        '
        '_lblTapesF_6
        '
        Me._lblTapesF_6.AutoSize = True
        Me._lblTapesF_6.BackColor = System.Drawing.SystemColors.Control
        Me._lblTapesF_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblTapesF_6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblTapesF_6.ForeColor = System.Drawing.Color.Blue
        Me.lblTapesF.SetIndex(Me._lblTapesF_6, CType(6, Short))
        Me._lblTapesF_6.Location = New System.Drawing.Point(401, 12)
        Me._lblTapesF_6.Name = "_lblTapesF_6"
        Me._lblTapesF_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblTapesF_6.Size = New System.Drawing.Size(22, 16)
        Me._lblTapesF_6.TabIndex = 124
        Me._lblTapesF_6.Text = "F7"
        '
        '_lblTapesF_7
        '
        Me._lblTapesF_7.AutoSize = True
        Me._lblTapesF_7.BackColor = System.Drawing.SystemColors.Control
        Me._lblTapesF_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblTapesF_7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblTapesF_7.ForeColor = System.Drawing.Color.Blue
        Me.lblTapesF.SetIndex(Me._lblTapesF_7, CType(7, Short))
        Me._lblTapesF_7.Location = New System.Drawing.Point(456, 12)
        Me._lblTapesF_7.Name = "_lblTapesF_7"
        Me._lblTapesF_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblTapesF_7.Size = New System.Drawing.Size(22, 16)
        Me._lblTapesF_7.TabIndex = 123
        Me._lblTapesF_7.Text = "F8"
        '
        '_lblTapesF_8
        '
        Me._lblTapesF_8.AutoSize = True
        Me._lblTapesF_8.BackColor = System.Drawing.SystemColors.Control
        Me._lblTapesF_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblTapesF_8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblTapesF_8.ForeColor = System.Drawing.Color.Blue
        Me.lblTapesF.SetIndex(Me._lblTapesF_8, CType(8, Short))
        Me._lblTapesF_8.Location = New System.Drawing.Point(513, 12)
        Me._lblTapesF_8.Name = "_lblTapesF_8"
        Me._lblTapesF_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblTapesF_8.Size = New System.Drawing.Size(22, 16)
        Me._lblTapesF_8.TabIndex = 122
        Me._lblTapesF_8.Text = "F9"
        '
        '_lblTapesF_9
        '
        Me._lblTapesF_9.AutoSize = True
        Me._lblTapesF_9.BackColor = System.Drawing.SystemColors.Control
        Me._lblTapesF_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblTapesF_9.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblTapesF_9.ForeColor = System.Drawing.Color.Blue
        Me.lblTapesF.SetIndex(Me._lblTapesF_9, CType(9, Short))
        Me._lblTapesF_9.Location = New System.Drawing.Point(566, 12)
        Me._lblTapesF_9.Name = "_lblTapesF_9"
        Me._lblTapesF_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblTapesF_9.Size = New System.Drawing.Size(30, 16)
        Me._lblTapesF_9.TabIndex = 121
        Me._lblTapesF_9.Text = "F10"
        '
        '_lblTapesF_10
        '
        Me._lblTapesF_10.AutoSize = True
        Me._lblTapesF_10.BackColor = System.Drawing.SystemColors.Control
        Me._lblTapesF_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblTapesF_10.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblTapesF_10.ForeColor = System.Drawing.Color.Blue
        Me.lblTapesF.SetIndex(Me._lblTapesF_10, CType(10, Short))
        Me._lblTapesF_10.Location = New System.Drawing.Point(622, 12)
        Me._lblTapesF_10.Name = "_lblTapesF_10"
        Me._lblTapesF_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblTapesF_10.Size = New System.Drawing.Size(30, 16)
        Me._lblTapesF_10.TabIndex = 120
        Me._lblTapesF_10.Text = "F11"
        '
        '_lblTapesF_11
        '
        Me._lblTapesF_11.AutoSize = True
        Me._lblTapesF_11.BackColor = System.Drawing.SystemColors.Control
        Me._lblTapesF_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblTapesF_11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblTapesF_11.ForeColor = System.Drawing.Color.Blue
        Me.lblTapesF.SetIndex(Me._lblTapesF_11, CType(11, Short))
        Me._lblTapesF_11.Location = New System.Drawing.Point(677, 12)
        Me._lblTapesF_11.Name = "_lblTapesF_11"
        Me._lblTapesF_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblTapesF_11.Size = New System.Drawing.Size(30, 16)
        Me._lblTapesF_11.TabIndex = 119
        Me._lblTapesF_11.Text = "F12"
        '
        '_fraOperation_1
        '
        Me._fraOperation_1.BackColor = System.Drawing.SystemColors.Control
        Me._fraOperation_1.Controls.Add(Me.cmdCalculate)
        Me._fraOperation_1.Controls.Add(Me.mskAmountPay)
        Me._fraOperation_1.Controls.Add(Me.fraPayCurrency)
        Me._fraOperation_1.Controls.Add(Me.cboPaymentTypeCode)
        Me._fraOperation_1.Controls.Add(Me.cboPaymentType)
        Me._fraOperation_1.Controls.Add(Me.lblPaymentType)
        Me._fraOperation_1.Controls.Add(Me.lblAmountType)
        Me._fraOperation_1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraOperation_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraOperation.SetIndex(Me._fraOperation_1, CType(1, Short))
        Me._fraOperation_1.Location = New System.Drawing.Point(14, 254)
        Me._fraOperation_1.Name = "_fraOperation_1"
        Me._fraOperation_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraOperation_1.Size = New System.Drawing.Size(658, 282)
        Me._fraOperation_1.TabIndex = 41
        Me._fraOperation_1.TabStop = False
        Me._fraOperation_1.Visible = False
        '
        'cmdCalculate
        '
        Me.cmdCalculate.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCalculate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCalculate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCalculate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCalculate.Image = CType(resources.GetObject("cmdCalculate.Image"), System.Drawing.Image)
        Me.cmdCalculate.Location = New System.Drawing.Point(444, 99)
        Me.cmdCalculate.Name = "cmdCalculate"
        Me.cmdCalculate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCalculate.Size = New System.Drawing.Size(39, 27)
        Me.cmdCalculate.TabIndex = 32
        Me.cmdCalculate.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCalculate.UseVisualStyleBackColor = True
        '
        'mskAmountPay
        '
        Me.mskAmountPay.BackColor = System.Drawing.SystemColors.Window
        Me.mskAmountPay.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskAmountPay.FontSize = CType(10, Short)
        Me.mskAmountPay.GAllowEmpty = False
        Me.mskAmountPay.GEnabled = True
        Me.mskAmountPay.Location = New System.Drawing.Point(188, 100)
        Me.mskAmountPay.Name = "mskAmountPay"
        Me.mskAmountPay.Negative = False
        Me.mskAmountPay.Size = New System.Drawing.Size(239, 23)
        Me.mskAmountPay.TabIndex = 31
        Me.mskAmountPay.ViewFormat = ""
        '
        'fraPayCurrency
        '
        Me.fraPayCurrency.BackColor = System.Drawing.SystemColors.Control
        Me.fraPayCurrency.Controls.Add(Me.lblPayCurrency)
        Me.fraPayCurrency.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraPayCurrency.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPayCurrency.Location = New System.Drawing.Point(518, 83)
        Me.fraPayCurrency.Name = "fraPayCurrency"
        Me.fraPayCurrency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraPayCurrency.Size = New System.Drawing.Size(133, 50)
        Me.fraPayCurrency.TabIndex = 60
        Me.fraPayCurrency.TabStop = False
        Me.fraPayCurrency.Text = "Devise"
        Me.fraPayCurrency.Visible = False
        '
        'lblPayCurrency
        '
        Me.lblPayCurrency.AutoSize = True
        Me.lblPayCurrency.BackColor = System.Drawing.SystemColors.Control
        Me.lblPayCurrency.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPayCurrency.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPayCurrency.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPayCurrency.Location = New System.Drawing.Point(65, 24)
        Me.lblPayCurrency.Name = "lblPayCurrency"
        Me.lblPayCurrency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPayCurrency.Size = New System.Drawing.Size(72, 16)
        Me.lblPayCurrency.TabIndex = 61
        Me.lblPayCurrency.Text = "0,00 FRF"
        Me.lblPayCurrency.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboPaymentTypeCode
        '
        Me.cboPaymentTypeCode.BackColor = System.Drawing.SystemColors.Window
        Me.cboPaymentTypeCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboPaymentTypeCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPaymentTypeCode.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboPaymentTypeCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboPaymentTypeCode.Location = New System.Drawing.Point(188, 68)
        Me.cboPaymentTypeCode.Name = "cboPaymentTypeCode"
        Me.cboPaymentTypeCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboPaymentTypeCode.Size = New System.Drawing.Size(295, 24)
        Me.cboPaymentTypeCode.TabIndex = 55
        Me.cboPaymentTypeCode.Visible = False
        '
        'cboPaymentType
        '
        Me.cboPaymentType.BackColor = System.Drawing.SystemColors.Window
        Me.cboPaymentType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboPaymentType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPaymentType.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboPaymentType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboPaymentType.Location = New System.Drawing.Point(190, 40)
        Me.cboPaymentType.Name = "cboPaymentType"
        Me.cboPaymentType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboPaymentType.Size = New System.Drawing.Size(295, 24)
        Me.cboPaymentType.TabIndex = 29
        '
        'lblPaymentType
        '
        Me.lblPaymentType.BackColor = System.Drawing.SystemColors.Control
        Me.lblPaymentType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPaymentType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPaymentType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPaymentType.Location = New System.Drawing.Point(24, 42)
        Me.lblPaymentType.Name = "lblPaymentType"
        Me.lblPaymentType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPaymentType.Size = New System.Drawing.Size(129, 23)
        Me.lblPaymentType.TabIndex = 28
        Me.lblPaymentType.Text = "Mode de &règlement :"
        '
        'lblAmountType
        '
        Me.lblAmountType.AutoSize = True
        Me.lblAmountType.BackColor = System.Drawing.SystemColors.Control
        Me.lblAmountType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAmountType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAmountType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAmountType.Location = New System.Drawing.Point(26, 102)
        Me.lblAmountType.Name = "lblAmountType"
        Me.lblAmountType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAmountType.Size = New System.Drawing.Size(63, 16)
        Me.lblAmountType.TabIndex = 30
        Me.lblAmountType.Text = "&Montant :"
        '
        'fraTransaction
        '
        Me.fraTransaction.Controls.Add(Me.cmdFamily)
        Me.fraTransaction.Controls.Add(Me.fraCA)
        Me.fraTransaction.Controls.Add(Me.GEcboOperation)
        Me.fraTransaction.Controls.Add(Me.cmdDelete)
        Me.fraTransaction.Controls.Add(Me.cmdFidelity)
        Me.fraTransaction.Controls.Add(Me.cmdModify)
        Me.fraTransaction.Controls.Add(Me.cmdAdd)
        Me.fraTransaction.Controls.Add(Me.fraPayed)
        Me.fraTransaction.Controls.Add(Me._fraOperation_0)
        Me.fraTransaction.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraTransaction.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraTransaction.Location = New System.Drawing.Point(3, 0)
        Me.fraTransaction.Name = "fraTransaction"
        Me.fraTransaction.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraTransaction.Size = New System.Drawing.Size(788, 228)
        Me.fraTransaction.TabIndex = 0
        Me.fraTransaction.TabStop = False
        Me.fraTransaction.Text = " Transaction N° "
        '
        'cmdFamily
        '
        Me.cmdFamily.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFamily.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFamily.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFamily.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFamily.Image = CType(resources.GetObject("cmdFamily.Image"), System.Drawing.Image)
        Me.cmdFamily.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdFamily.Location = New System.Drawing.Point(309, 173)
        Me.cmdFamily.Name = "cmdFamily"
        Me.cmdFamily.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFamily.Size = New System.Drawing.Size(63, 50)
        Me.cmdFamily.TabIndex = 66
        Me.cmdFamily.TabStop = False
        Me.cmdFamily.Text = "&Famille"
        Me.cmdFamily.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdFamily.UseVisualStyleBackColor = True
        '
        'fraCA
        '
        Me.fraCA.BackColor = System.Drawing.SystemColors.Control
        Me.fraCA.Controls.Add(Me.lblCAEUR)
        Me.fraCA.Controls.Add(Me.lblCA)
        Me.fraCA.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCA.Location = New System.Drawing.Point(505, 172)
        Me.fraCA.Name = "fraCA"
        Me.fraCA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCA.Size = New System.Drawing.Size(144, 52)
        Me.fraCA.TabIndex = 45
        Me.fraCA.TabStop = False
        Me.fraCA.Text = "C.A."
        '
        'lblCAEUR
        '
        Me.lblCAEUR.BackColor = System.Drawing.Color.Transparent
        Me.lblCAEUR.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCAEUR.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCAEUR.ForeColor = System.Drawing.Color.Black
        Me.lblCAEUR.Location = New System.Drawing.Point(8, 31)
        Me.lblCAEUR.Name = "lblCAEUR"
        Me.lblCAEUR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCAEUR.Size = New System.Drawing.Size(136, 18)
        Me.lblCAEUR.TabIndex = 46
        Me.lblCAEUR.Text = "0,00 EUR"
        Me.lblCAEUR.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCA
        '
        Me.lblCA.BackColor = System.Drawing.Color.Transparent
        Me.lblCA.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCA.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCA.Location = New System.Drawing.Point(8, 13)
        Me.lblCA.Name = "lblCA"
        Me.lblCA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCA.Size = New System.Drawing.Size(136, 18)
        Me.lblCA.TabIndex = 33
        Me.lblCA.Text = "0,00 FRF"
        Me.lblCA.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GEcboOperation
        '
        Me.GEcboOperation.BackColor = System.Drawing.SystemColors.Window
        Me.GEcboOperation.BoundText = ""
        Me.GEcboOperation.DatabaseName = Nothing
        Me.GEcboOperation.Domain = "0"
        Me.GEcboOperation.EmptyAllowed = False
        Me.GEcboOperation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GEcboOperation.FontSize = 10
        Me.GEcboOperation.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GEcboOperation.GEnabled = True
        Me.GEcboOperation.Language = Nothing
        Me.GEcboOperation.Location = New System.Drawing.Point(8, 173)
        Me.GEcboOperation.Name = "GEcboOperation"
        Me.GEcboOperation.Size = New System.Drawing.Size(168, 24)
        Me.GEcboOperation.TabIndex = 1
        '
        'cmdDelete
        '
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(121, 200)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(55, 23)
        Me.cmdDelete.TabIndex = 4
        Me.cmdDelete.Text = "&Supprimer"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdModify
        '
        Me.cmdModify.BackColor = System.Drawing.SystemColors.Control
        Me.cmdModify.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdModify.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdModify.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdModify.Location = New System.Drawing.Point(64, 200)
        Me.cmdModify.Name = "cmdModify"
        Me.cmdModify.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdModify.Size = New System.Drawing.Size(55, 23)
        Me.cmdModify.TabIndex = 3
        Me.cmdModify.Text = "Modifier"
        Me.cmdModify.UseVisualStyleBackColor = True
        '
        'cmdAdd
        '
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(8, 200)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(54, 23)
        Me.cmdAdd.TabIndex = 2
        Me.cmdAdd.Text = "Ajouter"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'fraPayed
        '
        Me.fraPayed.BackColor = System.Drawing.SystemColors.Control
        Me.fraPayed.Controls.Add(Me.lblTotalAmountEUR)
        Me.fraPayed.Controls.Add(Me.lblTotalAmount)
        Me.fraPayed.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraPayed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPayed.Location = New System.Drawing.Point(652, 172)
        Me.fraPayed.Name = "fraPayed"
        Me.fraPayed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraPayed.Size = New System.Drawing.Size(132, 52)
        Me.fraPayed.TabIndex = 40
        Me.fraPayed.TabStop = False
        Me.fraPayed.Text = "A Régler"
        '
        'lblTotalAmountEUR
        '
        Me.lblTotalAmountEUR.BackColor = System.Drawing.Color.Transparent
        Me.lblTotalAmountEUR.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTotalAmountEUR.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalAmountEUR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTotalAmountEUR.Location = New System.Drawing.Point(8, 31)
        Me.lblTotalAmountEUR.Name = "lblTotalAmountEUR"
        Me.lblTotalAmountEUR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTotalAmountEUR.Size = New System.Drawing.Size(122, 18)
        Me.lblTotalAmountEUR.TabIndex = 47
        Me.lblTotalAmountEUR.Text = "0,00 EUR"
        Me.lblTotalAmountEUR.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTotalAmount
        '
        Me.lblTotalAmount.BackColor = System.Drawing.Color.Transparent
        Me.lblTotalAmount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTotalAmount.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalAmount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTotalAmount.Location = New System.Drawing.Point(8, 14)
        Me.lblTotalAmount.Name = "lblTotalAmount"
        Me.lblTotalAmount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTotalAmount.Size = New System.Drawing.Size(122, 18)
        Me.lblTotalAmount.TabIndex = 43
        Me.lblTotalAmount.Text = "0,00 FRF"
        Me.lblTotalAmount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_fraOperation_0
        '
        Me._fraOperation_0.BackColor = System.Drawing.SystemColors.Control
        Me._fraOperation_0.Controls.Add(Me.mskStartValidityDate)
        Me._fraOperation_0.Controls.Add(Me.txtTicketCode)
        Me._fraOperation_0.Controls.Add(Me.cboTicket)
        Me._fraOperation_0.Controls.Add(Me.chkDeposit)
        Me._fraOperation_0.Controls.Add(Me.fraPU)
        Me._fraOperation_0.Controls.Add(Me.fraAmount)
        Me._fraOperation_0.Controls.Add(Me.mskQuantity)
        Me._fraOperation_0.Controls.Add(Me.mskVoucher)
        Me._fraOperation_0.Controls.Add(Me.GComboContractCustomer)
        Me._fraOperation_0.Controls.Add(Me.GComboPriceGroup)
        Me._fraOperation_0.Controls.Add(Me.GComboCompany)
        Me._fraOperation_0.Controls.Add(Me.lblCTLabel)
        Me._fraOperation_0.Controls.Add(Me.lblStartValidityDate)
        Me._fraOperation_0.Controls.Add(Me.lblEndValidityDate)
        Me._fraOperation_0.Controls.Add(Me.lblValidityDate)
        Me._fraOperation_0.Controls.Add(Me.lblStartEnd)
        Me._fraOperation_0.Controls.Add(Me.lblPriceGroup)
        Me._fraOperation_0.Controls.Add(Me.lblContractCustomer)
        Me._fraOperation_0.Controls.Add(Me.lblCompany)
        Me._fraOperation_0.Controls.Add(Me.lblTicket)
        Me._fraOperation_0.Controls.Add(Me.lblQuantity)
        Me._fraOperation_0.Controls.Add(Me.lblVoucher)
        Me._fraOperation_0.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraOperation_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraOperation.SetIndex(Me._fraOperation_0, CType(0, Short))
        Me._fraOperation_0.Location = New System.Drawing.Point(8, 13)
        Me._fraOperation_0.Name = "_fraOperation_0"
        Me._fraOperation_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraOperation_0.Size = New System.Drawing.Size(776, 157)
        Me._fraOperation_0.TabIndex = 0
        Me._fraOperation_0.TabStop = False
        Me._fraOperation_0.Visible = False
        '
        'mskStartValidityDate
        '
        Me.mskStartValidityDate.BackColor = System.Drawing.SystemColors.Window
        Me.mskStartValidityDate.BorderStyle = CType(1, Short)
        Me.mskStartValidityDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskStartValidityDate.FontBold = False
        Me.mskStartValidityDate.FontSize = CType(10, Short)
        Me.mskStartValidityDate.GEnabled = True
        Me.mskStartValidityDate.Location = New System.Drawing.Point(128, 127)
        Me.mskStartValidityDate.Mask = "##/##/####"
        Me.mskStartValidityDate.MaxLength = CType(0, Short)
        Me.mskStartValidityDate.Name = "mskStartValidityDate"
        Me.mskStartValidityDate.PasswordChar = Nothing
        Me.mskStartValidityDate.PromptInclude = True
        Me.mskStartValidityDate.Size = New System.Drawing.Size(92, 23)
        Me.mskStartValidityDate.TabIndex = 17
        Me.mskStartValidityDate.UpperLower = True
        '
        'txtTicketCode
        '
        Me.txtTicketCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtTicketCode.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTicketCode.Location = New System.Drawing.Point(128, 99)
        Me.txtTicketCode.MaxLength = 5
        Me.txtTicketCode.Name = "txtTicketCode"
        Me.txtTicketCode.Size = New System.Drawing.Size(78, 22)
        Me.txtTicketCode.TabIndex = 12
        '
        'cboTicket
        '
        Me.cboTicket.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTicket.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTicket.Location = New System.Drawing.Point(208, 98)
        Me.cboTicket.Name = "cboTicket"
        Me.cboTicket.Size = New System.Drawing.Size(304, 24)
        Me.cboTicket.TabIndex = 14
        '
        'chkDeposit
        '
        Me.chkDeposit.BackColor = System.Drawing.SystemColors.Control
        Me.chkDeposit.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDeposit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDeposit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDeposit.Location = New System.Drawing.Point(432, 129)
        Me.chkDeposit.Name = "chkDeposit"
        Me.chkDeposit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDeposit.Size = New System.Drawing.Size(77, 23)
        Me.chkDeposit.TabIndex = 20
        Me.chkDeposit.Text = "Dépôt"
        Me.chkDeposit.UseVisualStyleBackColor = False
        '
        'fraPU
        '
        Me.fraPU.BackColor = System.Drawing.SystemColors.Control
        Me.fraPU.Controls.Add(Me.lblSupp)
        Me.fraPU.Controls.Add(Me.lblLinkTicket)
        Me.fraPU.Controls.Add(Me.lblTicketPrice)
        Me.fraPU.Controls.Add(Me.mskTicketPrice)
        Me.fraPU.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraPU.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPU.Location = New System.Drawing.Point(516, 77)
        Me.fraPU.Name = "fraPU"
        Me.fraPU.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraPU.Size = New System.Drawing.Size(125, 76)
        Me.fraPU.TabIndex = 13
        Me.fraPU.TabStop = False
        Me.fraPU.Text = "Prix unitaire"
        '
        'lblSupp
        '
        Me.lblSupp.BackColor = System.Drawing.Color.Transparent
        Me.lblSupp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSupp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSupp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSupp.Location = New System.Drawing.Point(8, 45)
        Me.lblSupp.Name = "lblSupp"
        Me.lblSupp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSupp.Size = New System.Drawing.Size(104, 13)
        Me.lblSupp.TabIndex = 1
        Me.lblSupp.Text = " Avec titres liés :"
        Me.lblSupp.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLinkTicket
        '
        Me.lblLinkTicket.BackColor = System.Drawing.Color.Transparent
        Me.lblLinkTicket.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLinkTicket.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLinkTicket.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLinkTicket.Location = New System.Drawing.Point(8, 57)
        Me.lblLinkTicket.Name = "lblLinkTicket"
        Me.lblLinkTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLinkTicket.Size = New System.Drawing.Size(104, 18)
        Me.lblLinkTicket.TabIndex = 2
        Me.lblLinkTicket.Text = "0,00 FRF"
        Me.lblLinkTicket.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblLinkTicket.Visible = False
        '
        'lblTicketPrice
        '
        Me.lblTicketPrice.BackColor = System.Drawing.SystemColors.Control
        Me.lblTicketPrice.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTicketPrice.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTicketPrice.ForeColor = System.Drawing.Color.Black
        Me.lblTicketPrice.Location = New System.Drawing.Point(8, 22)
        Me.lblTicketPrice.Name = "lblTicketPrice"
        Me.lblTicketPrice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTicketPrice.Size = New System.Drawing.Size(104, 18)
        Me.lblTicketPrice.TabIndex = 0
        Me.lblTicketPrice.Text = "0,00 FRF"
        Me.lblTicketPrice.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'mskTicketPrice
        '
        Me.mskTicketPrice.BackColor = System.Drawing.SystemColors.Window
        Me.mskTicketPrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskTicketPrice.FontSize = CType(10, Short)
        Me.mskTicketPrice.GAllowEmpty = False
        Me.mskTicketPrice.GEnabled = True
        Me.mskTicketPrice.Location = New System.Drawing.Point(5, 22)
        Me.mskTicketPrice.Name = "mskTicketPrice"
        Me.mskTicketPrice.Negative = False
        Me.mskTicketPrice.Size = New System.Drawing.Size(104, 23)
        Me.mskTicketPrice.TabIndex = 13
        Me.mskTicketPrice.ViewFormat = ""
        Me.mskTicketPrice.Visible = False
        '
        'fraAmount
        '
        Me.fraAmount.BackColor = System.Drawing.SystemColors.Control
        Me.fraAmount.Controls.Add(Me.lblTAmountNoFormat)
        Me.fraAmount.Controls.Add(Me.lblTAmount)
        Me.fraAmount.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAmount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAmount.Location = New System.Drawing.Point(644, 77)
        Me.fraAmount.Name = "fraAmount"
        Me.fraAmount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAmount.Size = New System.Drawing.Size(127, 76)
        Me.fraAmount.TabIndex = 48
        Me.fraAmount.TabStop = False
        Me.fraAmount.Text = "Montant"
        '
        'lblTAmountNoFormat
        '
        Me.lblTAmountNoFormat.BackColor = System.Drawing.Color.Transparent
        Me.lblTAmountNoFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTAmountNoFormat.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTAmountNoFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTAmountNoFormat.Location = New System.Drawing.Point(8, 48)
        Me.lblTAmountNoFormat.Name = "lblTAmountNoFormat"
        Me.lblTAmountNoFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTAmountNoFormat.Size = New System.Drawing.Size(112, 18)
        Me.lblTAmountNoFormat.TabIndex = 57
        Me.lblTAmountNoFormat.Text = "0,00"
        Me.lblTAmountNoFormat.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblTAmountNoFormat.Visible = False
        '
        'lblTAmount
        '
        Me.lblTAmount.BackColor = System.Drawing.Color.Transparent
        Me.lblTAmount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTAmount.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTAmount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTAmount.Location = New System.Drawing.Point(8, 24)
        Me.lblTAmount.Name = "lblTAmount"
        Me.lblTAmount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTAmount.Size = New System.Drawing.Size(112, 18)
        Me.lblTAmount.TabIndex = 49
        Me.lblTAmount.Text = "0,00 FRF"
        Me.lblTAmount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'mskQuantity
        '
        Me.mskQuantity.AcceptsReturn = True
        Me.mskQuantity.BackColor = System.Drawing.SystemColors.Window
        Me.mskQuantity.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.mskQuantity.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskQuantity.ForeColor = System.Drawing.SystemColors.WindowText
        Me.mskQuantity.Location = New System.Drawing.Point(32, 99)
        Me.mskQuantity.MaxLength = 4
        Me.mskQuantity.Name = "mskQuantity"
        Me.mskQuantity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.mskQuantity.Size = New System.Drawing.Size(51, 22)
        Me.mskQuantity.TabIndex = 10
        '
        'mskVoucher
        '
        Me.mskVoucher.AcceptsReturn = True
        Me.mskVoucher.BackColor = System.Drawing.SystemColors.Window
        Me.mskVoucher.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.mskVoucher.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskVoucher.ForeColor = System.Drawing.SystemColors.WindowText
        Me.mskVoucher.Location = New System.Drawing.Point(613, 43)
        Me.mskVoucher.MaxLength = 32
        Me.mskVoucher.Name = "mskVoucher"
        Me.mskVoucher.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.mskVoucher.Size = New System.Drawing.Size(154, 23)
        Me.mskVoucher.TabIndex = 6
        Me.mskVoucher.Visible = False
        '
        'GComboContractCustomer
        '
        Me.GComboContractCustomer.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboContractCustomer.BoundColumn = Nothing
        Me.GComboContractCustomer.BoundText = ""
        Me.GComboContractCustomer.DSN = Nothing
        Me.GComboContractCustomer.FontSize = CType(10, Short)
        Me.GComboContractCustomer.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboContractCustomer.GEnabled = True
        Me.GComboContractCustomer.ListField = Nothing
        Me.GComboContractCustomer.Location = New System.Drawing.Point(128, 44)
        Me.GComboContractCustomer.Mask = Nothing
        Me.GComboContractCustomer.MaxLength = CType(5, Short)
        Me.GComboContractCustomer.Name = "GComboContractCustomer"
        Me.GComboContractCustomer.SelectedIndex = -1
        Me.GComboContractCustomer.Size = New System.Drawing.Size(384, 25)
        Me.GComboContractCustomer.SQL = Nothing
        Me.GComboContractCustomer.TabIndex = 4
        Me.GComboContractCustomer.Tabul = False
        Me.GComboContractCustomer.TextProportion = 0.2
        Me.GComboContractCustomer.UpperLower = False
        Me.GComboContractCustomer.VisibleText = True
        '
        'GComboPriceGroup
        '
        Me.GComboPriceGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboPriceGroup.BoundColumn = Nothing
        Me.GComboPriceGroup.BoundText = ""
        Me.GComboPriceGroup.DSN = Nothing
        Me.GComboPriceGroup.FontSize = CType(10, Short)
        Me.GComboPriceGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboPriceGroup.GEnabled = True
        Me.GComboPriceGroup.ListField = Nothing
        Me.GComboPriceGroup.Location = New System.Drawing.Point(128, 71)
        Me.GComboPriceGroup.Mask = Nothing
        Me.GComboPriceGroup.MaxLength = CType(5, Short)
        Me.GComboPriceGroup.Name = "GComboPriceGroup"
        Me.GComboPriceGroup.SelectedIndex = -1
        Me.GComboPriceGroup.Size = New System.Drawing.Size(384, 25)
        Me.GComboPriceGroup.SQL = Nothing
        Me.GComboPriceGroup.TabIndex = 8
        Me.GComboPriceGroup.Tabul = False
        Me.GComboPriceGroup.TextProportion = 0.2
        Me.GComboPriceGroup.UpperLower = False
        Me.GComboPriceGroup.VisibleText = True
        '
        'GComboCompany
        '
        Me.GComboCompany.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboCompany.BoundColumn = Nothing
        Me.GComboCompany.BoundText = ""
        Me.GComboCompany.DSN = Nothing
        Me.GComboCompany.FontSize = CType(10, Short)
        Me.GComboCompany.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboCompany.GEnabled = True
        Me.GComboCompany.ListField = Nothing
        Me.GComboCompany.Location = New System.Drawing.Point(128, 14)
        Me.GComboCompany.Mask = Nothing
        Me.GComboCompany.MaxLength = CType(5, Short)
        Me.GComboCompany.Name = "GComboCompany"
        Me.GComboCompany.SelectedIndex = -1
        Me.GComboCompany.Size = New System.Drawing.Size(384, 26)
        Me.GComboCompany.SQL = Nothing
        Me.GComboCompany.TabIndex = 1
        Me.GComboCompany.Tabul = False
        Me.GComboCompany.TextProportion = 0.2
        Me.GComboCompany.UpperLower = False
        Me.GComboCompany.VisibleText = True
        '
        'lblCTLabel
        '
        Me.lblCTLabel.AutoSize = True
        Me.lblCTLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblCTLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCTLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCTLabel.ForeColor = System.Drawing.Color.Blue
        Me.lblCTLabel.Location = New System.Drawing.Point(614, 16)
        Me.lblCTLabel.Name = "lblCTLabel"
        Me.lblCTLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCTLabel.Size = New System.Drawing.Size(143, 16)
        Me.lblCTLabel.TabIndex = 2
        Me.lblCTLabel.Text = "Libellé caté. clientèle"
        Me.lblCTLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStartValidityDate
        '
        Me.lblStartValidityDate.AutoSize = True
        Me.lblStartValidityDate.BackColor = System.Drawing.Color.Transparent
        Me.lblStartValidityDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStartValidityDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartValidityDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartValidityDate.Location = New System.Drawing.Point(60, 129)
        Me.lblStartValidityDate.Name = "lblStartValidityDate"
        Me.lblStartValidityDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStartValidityDate.Size = New System.Drawing.Size(50, 16)
        Me.lblStartValidityDate.TabIndex = 16
        Me.lblStartValidityDate.Text = "Début :"
        '
        'lblEndValidityDate
        '
        Me.lblEndValidityDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblEndValidityDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEndValidityDate.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndValidityDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndValidityDate.Location = New System.Drawing.Point(280, 130)
        Me.lblEndValidityDate.Name = "lblEndValidityDate"
        Me.lblEndValidityDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEndValidityDate.Size = New System.Drawing.Size(110, 18)
        Me.lblEndValidityDate.TabIndex = 19
        '
        'lblValidityDate
        '
        Me.lblValidityDate.AutoSize = True
        Me.lblValidityDate.BackColor = System.Drawing.Color.Transparent
        Me.lblValidityDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblValidityDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValidityDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblValidityDate.Location = New System.Drawing.Point(4, 129)
        Me.lblValidityDate.Name = "lblValidityDate"
        Me.lblValidityDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblValidityDate.Size = New System.Drawing.Size(50, 16)
        Me.lblValidityDate.TabIndex = 15
        Me.lblValidityDate.Text = "Validité"
        '
        'lblStartEnd
        '
        Me.lblStartEnd.AutoSize = True
        Me.lblStartEnd.BackColor = System.Drawing.Color.Transparent
        Me.lblStartEnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStartEnd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartEnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartEnd.Location = New System.Drawing.Point(248, 129)
        Me.lblStartEnd.Name = "lblStartEnd"
        Me.lblStartEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStartEnd.Size = New System.Drawing.Size(34, 16)
        Me.lblStartEnd.TabIndex = 18
        Me.lblStartEnd.Text = "Fin :"
        Me.lblStartEnd.Visible = False
        '
        'lblPriceGroup
        '
        Me.lblPriceGroup.AutoSize = True
        Me.lblPriceGroup.BackColor = System.Drawing.Color.Transparent
        Me.lblPriceGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPriceGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPriceGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPriceGroup.Location = New System.Drawing.Point(4, 72)
        Me.lblPriceGroup.Name = "lblPriceGroup"
        Me.lblPriceGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPriceGroup.Size = New System.Drawing.Size(107, 16)
        Me.lblPriceGroup.TabIndex = 7
        Me.lblPriceGroup.Text = "Groupe tarifaire :"
        '
        'lblContractCustomer
        '
        Me.lblContractCustomer.AutoSize = True
        Me.lblContractCustomer.BackColor = System.Drawing.Color.Transparent
        Me.lblContractCustomer.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContractCustomer.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContractCustomer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContractCustomer.Location = New System.Drawing.Point(4, 45)
        Me.lblContractCustomer.Name = "lblContractCustomer"
        Me.lblContractCustomer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContractCustomer.Size = New System.Drawing.Size(113, 16)
        Me.lblContractCustomer.TabIndex = 3
        Me.lblContractCustomer.Text = "Client en compte :"
        '
        'lblCompany
        '
        Me.lblCompany.AutoSize = True
        Me.lblCompany.BackColor = System.Drawing.Color.Transparent
        Me.lblCompany.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompany.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompany.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompany.Location = New System.Drawing.Point(4, 19)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompany.Size = New System.Drawing.Size(72, 16)
        Me.lblCompany.TabIndex = 0
        Me.lblCompany.Text = "Exploitant :"
        '
        'lblTicket
        '
        Me.lblTicket.AutoSize = True
        Me.lblTicket.BackColor = System.Drawing.Color.Transparent
        Me.lblTicket.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTicket.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTicket.Location = New System.Drawing.Point(84, 102)
        Me.lblTicket.Name = "lblTicket"
        Me.lblTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTicket.Size = New System.Drawing.Size(40, 16)
        Me.lblTicket.TabIndex = 11
        Me.lblTicket.Text = "&Titre:"
        '
        'lblQuantity
        '
        Me.lblQuantity.AutoSize = True
        Me.lblQuantity.BackColor = System.Drawing.Color.Transparent
        Me.lblQuantity.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblQuantity.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQuantity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblQuantity.Location = New System.Drawing.Point(6, 100)
        Me.lblQuantity.Name = "lblQuantity"
        Me.lblQuantity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblQuantity.Size = New System.Drawing.Size(37, 16)
        Me.lblQuantity.TabIndex = 9
        Me.lblQuantity.Text = "Qté :"
        '
        'lblVoucher
        '
        Me.lblVoucher.AutoSize = True
        Me.lblVoucher.BackColor = System.Drawing.Color.Transparent
        Me.lblVoucher.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVoucher.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVoucher.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVoucher.Location = New System.Drawing.Point(520, 44)
        Me.lblVoucher.Name = "lblVoucher"
        Me.lblVoucher.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVoucher.Size = New System.Drawing.Size(94, 16)
        Me.lblVoucher.TabIndex = 5
        Me.lblVoucher.Text = "N° commande:"
        Me.lblVoucher.Visible = False
        '
        'tmrSale
        '
        Me.tmrSale.Interval = 250
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCashDesk, Me.mnuReport, Me.mnuEvidence, Me.mnuSearch, Me.mnuSupport, Me.mnuAutoControl, Me.mnuHelp})
        '
        'mnuCashDesk
        '
        Me.mnuCashDesk.Index = 0
        Me.mnuCashDesk.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCashDeskConfig, Me.mnuCashDeskControl, Me.mnuAutoPrint, Me.mnuConnectSuper, Me.MenuItem2, Me.mnuServers, Me.mnuCashDeskSeparator6, Me.mnuCashDeskStop, Me.mnuCashDeskExit})
        Me.mnuCashDesk.Text = "Caisse"
        '
        'mnuCashDeskConfig
        '
        Me.mnuCashDeskConfig.Index = 0
        Me.mnuCashDeskConfig.Text = "Configuration"
        '
        'mnuCashDeskControl
        '
        Me.mnuCashDeskControl.Checked = True
        Me.mnuCashDeskControl.Index = 1
        Me.mnuCashDeskControl.Text = "Contrôle d'unicité suspendu"
        '
        'mnuAutoPrint
        '
        Me.mnuAutoPrint.Index = 2
        Me.mnuAutoPrint.Text = "mnuAutoPrint"
        '
        'mnuConnectSuper
        '
        Me.mnuConnectSuper.Index = 3
        Me.mnuConnectSuper.Text = "Mode superviseur"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 4
        Me.MenuItem2.Text = "-"
        Me.MenuItem2.Visible = False
        '
        'mnuServers
        '
        Me.mnuServers.Index = 5
        Me.mnuServers.Text = "mnuServers"
        '
        'mnuCashDeskSeparator6
        '
        Me.mnuCashDeskSeparator6.Index = 6
        Me.mnuCashDeskSeparator6.Text = "-"
        '
        'mnuCashDeskStop
        '
        Me.mnuCashDeskStop.Index = 7
        Me.mnuCashDeskStop.Text = "Arrêter la caisse"
        '
        'mnuCashDeskExit
        '
        Me.mnuCashDeskExit.Index = 8
        Me.mnuCashDeskExit.Text = "Quitter"
        '
        'mnuReport
        '
        Me.mnuReport.Index = 1
        Me.mnuReport.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuReportPosition, Me.mnuReportSeparator1, Me.mnuReportSaleBook, Me.mnuReportTermBook, Me.mnuReportCancelBook, Me.mnuReportFreeBook, Me.mnuReportFreeBookDetailed, Me.mnuReportSeparator2, Me.mnuReportListPayment, Me.mnuReportListTerm, Me.mnuReportSeparator3, Me.mnuReportBalance, Me.mnuReportSeparator4, Me.mnuReportStockSendCashDesk, Me.mnuReportStockSendCashState, Me.mnuReportStockPrinted, Me.mnuReportSerparato6, Me.mnuReportRecycledKeycard, Me.mnuReportSeparator5, Me.mnuReportHistoryBook})
        Me.mnuReport.Text = "Etat"
        '
        'mnuReportPosition
        '
        Me.mnuReportPosition.Index = 0
        Me.mnuReportPosition.Text = "Position de caisse"
        '
        'mnuReportSeparator1
        '
        Me.mnuReportSeparator1.Index = 1
        Me.mnuReportSeparator1.Text = "-"
        '
        'mnuReportSaleBook
        '
        Me.mnuReportSaleBook.Index = 2
        Me.mnuReportSaleBook.Text = "Journal des ventes"
        '
        'mnuReportTermBook
        '
        Me.mnuReportTermBook.Index = 3
        Me.mnuReportTermBook.Text = "Journal des termes"
        '
        'mnuReportCancelBook
        '
        Me.mnuReportCancelBook.Index = 4
        Me.mnuReportCancelBook.Text = "Journal des annulés"
        '
        'mnuReportFreeBook
        '
        Me.mnuReportFreeBook.Index = 5
        Me.mnuReportFreeBook.Text = "Journal des gratuits"
        '
        'mnuReportFreeBookDetailed
        '
        Me.mnuReportFreeBookDetailed.Index = 6
        Me.mnuReportFreeBookDetailed.Text = "Journal détaillé des gratuits"
        '
        'mnuReportSeparator2
        '
        Me.mnuReportSeparator2.Index = 7
        Me.mnuReportSeparator2.Text = "-"
        '
        'mnuReportListPayment
        '
        Me.mnuReportListPayment.Index = 8
        Me.mnuReportListPayment.Text = "Bordereau des règlements"
        '
        'mnuReportListTerm
        '
        Me.mnuReportListTerm.Index = 9
        Me.mnuReportListTerm.Text = "Bordereau des termes"
        '
        'mnuReportSeparator3
        '
        Me.mnuReportSeparator3.Index = 10
        Me.mnuReportSeparator3.Text = "-"
        '
        'mnuReportBalance
        '
        Me.mnuReportBalance.Index = 11
        Me.mnuReportBalance.Text = "Balance"
        '
        'mnuReportSeparator4
        '
        Me.mnuReportSeparator4.Index = 12
        Me.mnuReportSeparator4.Text = "-"
        '
        'mnuReportStockSendCashDesk
        '
        Me.mnuReportStockSendCashDesk.Index = 13
        Me.mnuReportStockSendCashDesk.Text = "!Approsionnement de la caisse"
        '
        'mnuReportStockSendCashState
        '
        Me.mnuReportStockSendCashState.Index = 14
        Me.mnuReportStockSendCashState.Text = "!Approvisionnement de la position"
        '
        'mnuReportStockPrinted
        '
        Me.mnuReportStockPrinted.Index = 15
        Me.mnuReportStockPrinted.Text = "!Plages de consommation"
        '
        'mnuReportSerparato6
        '
        Me.mnuReportSerparato6.Index = 16
        Me.mnuReportSerparato6.Text = "-"
        '
        'mnuReportRecycledKeycard
        '
        Me.mnuReportRecycledKeycard.Index = 17
        Me.mnuReportRecycledKeycard.Text = "Journal des Keycards Recyclées"
        '
        'mnuReportSeparator5
        '
        Me.mnuReportSeparator5.Index = 18
        Me.mnuReportSeparator5.Text = "-"
        '
        'mnuReportHistoryBook
        '
        Me.mnuReportHistoryBook.Index = 19
        Me.mnuReportHistoryBook.Text = "Bande journal"
        '
        'mnuEvidence
        '
        Me.mnuEvidence.Index = 2
        Me.mnuEvidence.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEvidenceReceipt, Me.mnuEvidenceDeliveryForm, Me.mnuDuplicate})
        Me.mnuEvidence.Text = "Justificatif"
        '
        'mnuEvidenceReceipt
        '
        Me.mnuEvidenceReceipt.Index = 0
        Me.mnuEvidenceReceipt.Text = "Reçu sur émettrice"
        '
        'mnuEvidenceDeliveryForm
        '
        Me.mnuEvidenceDeliveryForm.Index = 1
        Me.mnuEvidenceDeliveryForm.Text = "Reçu sur imprimante Windows"
        '
        'mnuDuplicate
        '
        Me.mnuDuplicate.Index = 2
        Me.mnuDuplicate.Text = "Duplicata"
        '
        'mnuSearch
        '
        Me.mnuSearch.Index = 3
        Me.mnuSearch.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSearchNumTicket, Me.mnuSearchMoreInfo, Me.mnuSearchContractCustomer, Me.mnuSearchPayment, Me.mnuSearchTransaction, Me.mnuSearchClient, Me.mnuSearchVoucher})
        Me.mnuSearch.Text = "Recherche"
        '
        'mnuSearchNumTicket
        '
        Me.mnuSearchNumTicket.Index = 0
        Me.mnuSearchNumTicket.Text = "Par numéro de titre"
        '
        'mnuSearchMoreInfo
        '
        Me.mnuSearchMoreInfo.Index = 1
        Me.mnuSearchMoreInfo.Text = "Par information complémentaire"
        '
        'mnuSearchContractCustomer
        '
        Me.mnuSearchContractCustomer.Index = 2
        Me.mnuSearchContractCustomer.Text = "Par client en compte"
        '
        'mnuSearchPayment
        '
        Me.mnuSearchPayment.Index = 3
        Me.mnuSearchPayment.Text = "Par Mode de Règlement"
        '
        'mnuSearchTransaction
        '
        Me.mnuSearchTransaction.Index = 4
        Me.mnuSearchTransaction.Text = "Par transaction"
        '
        'mnuSearchClient
        '
        Me.mnuSearchClient.Index = 5
        Me.mnuSearchClient.Text = "Par client"
        '
        'mnuSearchVoucher
        '
        Me.mnuSearchVoucher.Index = 6
        '
        'mnuSupport
        '
        Me.mnuSupport.Index = 4
        Me.mnuSupport.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuViewSupport, Me.mnuRecycleSupport, Me.mnuStock, Me.mnuAppro})
        Me.mnuSupport.Text = "Support"
        '
        'mnuViewSupport
        '
        Me.mnuViewSupport.Index = 0
        Me.mnuViewSupport.Text = "Visualiser"
        '
        'mnuRecycleSupport
        '
        Me.mnuRecycleSupport.Index = 1
        Me.mnuRecycleSupport.Text = "Recycler"
        '
        'mnuStock
        '
        Me.mnuStock.Index = 2
        Me.mnuStock.Text = "Consommation"
        '
        'mnuAppro
        '
        Me.mnuAppro.Index = 3
        Me.mnuAppro.Text = "Approvisionnement"
        '
        'mnuAutoControl
        '
        Me.mnuAutoControl.Index = 5
        Me.mnuAutoControl.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFollowTicket, Me.mnuFollowKeycard, Me.mnuBlockTicket, Me.mnuBlockKeycard})
        Me.mnuAutoControl.Text = "Contrôle automatique"
        '
        'mnuFollowTicket
        '
        Me.mnuFollowTicket.Enabled = False
        Me.mnuFollowTicket.Index = 0
        Me.mnuFollowTicket.Text = "Suivi du titre"
        Me.mnuFollowTicket.Visible = False
        '
        'mnuFollowKeycard
        '
        Me.mnuFollowKeycard.Index = 1
        Me.mnuFollowKeycard.Text = "Suivi du badge"
        '
        'mnuBlockTicket
        '
        Me.mnuBlockTicket.Enabled = False
        Me.mnuBlockTicket.Index = 2
        Me.mnuBlockTicket.Text = "Blocage du Ttitre"
        Me.mnuBlockTicket.Visible = False
        '
        'mnuBlockKeycard
        '
        Me.mnuBlockKeycard.Index = 3
        Me.mnuBlockKeycard.Text = "Blocage DU Badge"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 6
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpDoc, Me.mnuHelpSeparator1, Me.mnuAbout})
        Me.mnuHelp.Text = "&?"
        '
        'mnuHelpDoc
        '
        Me.mnuHelpDoc.Index = 0
        Me.mnuHelpDoc.Text = "Sommaire de l'aide"
        '
        'mnuHelpSeparator1
        '
        Me.mnuHelpSeparator1.Index = 1
        Me.mnuHelpSeparator1.Text = "-"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 2
        Me.mnuAbout.Text = "A propos de la vente"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusPanelMessage, Me.StatusPanelAccessControlServer, Me.StatusPanelDate, Me.StatusPanelTime})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 519)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.ShowItemToolTips = True
        Me.StatusStrip1.Size = New System.Drawing.Size(792, 23)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 63
        '
        'StatusPanelMessage
        '
        Me.StatusPanelMessage.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.StatusPanelMessage.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.StatusPanelMessage.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusPanelMessage.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.StatusPanelMessage.Name = "StatusPanelMessage"
        Me.StatusPanelMessage.Size = New System.Drawing.Size(493, 20)
        Me.StatusPanelMessage.Spring = True
        Me.StatusPanelMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StatusPanelAccessControlServer
        '
        Me.StatusPanelAccessControlServer.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusPanelAccessControlServer.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.StatusPanelAccessControlServer.Image = CType(resources.GetObject("StatusPanelAccessControlServer.Image"), System.Drawing.Image)
        Me.StatusPanelAccessControlServer.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.StatusPanelAccessControlServer.Name = "StatusPanelAccessControlServer"
        Me.StatusPanelAccessControlServer.Size = New System.Drawing.Size(20, 20)
        '
        'StatusPanelDate
        '
        Me.StatusPanelDate.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusPanelDate.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.StatusPanelDate.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.StatusPanelDate.Name = "StatusPanelDate"
        Me.StatusPanelDate.Size = New System.Drawing.Size(132, 20)
        Me.StatusPanelDate.Text = "StatusPanelDate"
        '
        'StatusPanelTime
        '
        Me.StatusPanelTime.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusPanelTime.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.StatusPanelTime.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.StatusPanelTime.Name = "StatusPanelTime"
        Me.StatusPanelTime.Size = New System.Drawing.Size(132, 20)
        Me.StatusPanelTime.Text = "StatusPanelTime"
        '
        'frmSale
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(792, 542)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.cmdOrder)
        Me.Controls.Add(Me.cmdMagneticCard)
        Me.Controls.Add(Me.cmdTempoSki)
        Me.Controls.Add(Me.fraTransaction)
        Me.Controls.Add(Me.TDBGridSale)
        Me.Controls.Add(Me.fraKeyboard)
        Me.Controls.Add(Me._fraOperation_2)
        Me.Controls.Add(Me._fraOperation_1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(167, 130)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "frmSale"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Vente"
        CType(Me.TDBGridSale, System.ComponentModel.ISupportInitialize).EndInit()
        Me._fraOperation_2.ResumeLayout(False)
        Me._fraOperation_2.PerformLayout()
        CType(Me.mskAmountRePay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraRepayCurrency.ResumeLayout(False)
        Me.fraRepayCurrency.PerformLayout()
        Me.fraKeyboard.ResumeLayout(False)
        Me.fraKeyboard.PerformLayout()
        Me._fraOperation_1.ResumeLayout(False)
        Me._fraOperation_1.PerformLayout()
        CType(Me.mskAmountPay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraPayCurrency.ResumeLayout(False)
        Me.fraPayCurrency.PerformLayout()
        Me.fraTransaction.ResumeLayout(False)
        Me.fraCA.ResumeLayout(False)
        CType(Me.GEcboOperation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraPayed.ResumeLayout(False)
        Me._fraOperation_0.ResumeLayout(False)
        Me._fraOperation_0.PerformLayout()
        CType(Me.mskStartValidityDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraPU.ResumeLayout(False)
        CType(Me.mskTicketPrice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraAmount.ResumeLayout(False)
        CType(Me.GComboContractCustomer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboPriceGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboCompany, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdAltF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdCtrlF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdShiftF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fraOperation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblTapesF, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
