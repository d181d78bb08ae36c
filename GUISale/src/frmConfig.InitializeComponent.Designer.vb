Friend Partial Class frmConfig
	Inherits System.Windows.Forms.Form
#Region "Code généré par le Concepteur Windows Form "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfig))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.SSTabConfig = New System.Windows.Forms.TabControl
		Me._SSTabConfig_TabPage0 = New System.Windows.Forms.TabPage
		Me.fraRepayment = New System.Windows.Forms.GroupBox
		Me.chkAuto = New System.Windows.Forms.CheckBox
		Me.fraPrint = New System.Windows.Forms.GroupBox
		Me.chkDuplicataAfterTickets = New System.Windows.Forms.CheckBox
		Me.chkAuFilDeLEau = New System.Windows.Forms.CheckBox
		Me.chkValidity = New System.Windows.Forms.CheckBox
		Me.fraInvoicing = New System.Windows.Forms.GroupBox
		Me.chkInvoicingWithKCNum = New System.Windows.Forms.CheckBox
		Me.chkInvoicingPrintDirect = New System.Windows.Forms.CheckBox
		Me.cboIQuality = New System.Windows.Forms.ComboBox
		Me.ChkInvoicing = New System.Windows.Forms.CheckBox
		Me.GMskInvoicingCopies = New GXMask.GMask
		Me.lblInvoicingCopies = New System.Windows.Forms.Label
		Me.lblInvoicingQuality = New System.Windows.Forms.Label
		Me.fraCancel = New System.Windows.Forms.GroupBox
		Me.chkCancelLinkTicketWithMainTicket = New System.Windows.Forms.CheckBox
		Me.mskTime = New GXMask.GMask
		Me.lblTime = New System.Windows.Forms.Label
		Me.fraTransChange = New System.Windows.Forms.GroupBox
		Me.chkAllowCreateClient = New System.Windows.Forms.CheckBox
		Me.optOneOperation = New System.Windows.Forms.RadioButton
		Me.optSeveralOperation = New System.Windows.Forms.RadioButton
		Me.chkAllowUpdateClient = New System.Windows.Forms.CheckBox
		Me.chkChange = New System.Windows.Forms.CheckBox
		Me.fraTomorrow = New System.Windows.Forms.GroupBox
		Me.ChkReturn = New System.Windows.Forms.CheckBox
		Me.mskHour = New GXMask.GMask
		Me.lblHour = New System.Windows.Forms.Label
		Me.lblFrom = New System.Windows.Forms.Label
		Me.fraDefault = New System.Windows.Forms.GroupBox
		Me.chkDeposit = New System.Windows.Forms.CheckBox
		Me.GCboDefaultContractCustomer = New GXCombo.GCombo
		Me.GcboDefaultUnit = New GXCombo.GCombo
		Me.GcboDefaultPriceGroup = New GXCombo.GCombo
		Me.lblUnit = New System.Windows.Forms.Label
		Me.lblPriceGroup = New System.Windows.Forms.Label
		Me.lblContractCustomer = New System.Windows.Forms.Label
		Me._SSTabConfig_TabPage1 = New System.Windows.Forms.TabPage
		Me.lblCompany = New System.Windows.Forms.Label
		Me.GcboCompany = New GXCombo.GCombo
		Me.fraKeyboard = New System.Windows.Forms.GroupBox
		Me._cmdCtrlF_114 = New System.Windows.Forms.Button
		Me._cmdCtrlF_123 = New System.Windows.Forms.Button
		Me._cmdCtrlF_122 = New System.Windows.Forms.Button
		Me._cmdCtrlF_121 = New System.Windows.Forms.Button
		Me._cmdCtrlF_120 = New System.Windows.Forms.Button
		Me._cmdCtrlF_119 = New System.Windows.Forms.Button
		Me._cmdCtrlF_118 = New System.Windows.Forms.Button
		Me._cmdCtrlF_117 = New System.Windows.Forms.Button
		Me._cmdCtrlF_116 = New System.Windows.Forms.Button
		Me._cmdCtrlF_115 = New System.Windows.Forms.Button
		Me._cmdAltF_113 = New System.Windows.Forms.Button
		Me._cmdCtrlF_113 = New System.Windows.Forms.Button
		Me._cmdF_112 = New System.Windows.Forms.Button
		Me._cmdF_113 = New System.Windows.Forms.Button
		Me._cmdAltF_123 = New System.Windows.Forms.Button
		Me._cmdAltF_122 = New System.Windows.Forms.Button
		Me._cmdAltF_121 = New System.Windows.Forms.Button
		Me._cmdAltF_120 = New System.Windows.Forms.Button
		Me._cmdAltF_119 = New System.Windows.Forms.Button
		Me._cmdAltF_118 = New System.Windows.Forms.Button
		Me._cmdAltF_117 = New System.Windows.Forms.Button
		Me._cmdAltF_116 = New System.Windows.Forms.Button
		Me._cmdAltF_115 = New System.Windows.Forms.Button
		Me._cmdAltF_114 = New System.Windows.Forms.Button
		Me._cmdShiftF_123 = New System.Windows.Forms.Button
		Me._cmdShiftF_122 = New System.Windows.Forms.Button
		Me._cmdShiftF_121 = New System.Windows.Forms.Button
		Me._cmdShiftF_120 = New System.Windows.Forms.Button
		Me._cmdShiftF_119 = New System.Windows.Forms.Button
		Me._cmdShiftF_118 = New System.Windows.Forms.Button
		Me._cmdShiftF_117 = New System.Windows.Forms.Button
		Me._cmdShiftF_116 = New System.Windows.Forms.Button
		Me._cmdShiftF_115 = New System.Windows.Forms.Button
		Me._cmdShiftF_114 = New System.Windows.Forms.Button
		Me._cmdShiftF_113 = New System.Windows.Forms.Button
		Me._cmdF_123 = New System.Windows.Forms.Button
		Me._cmdF_122 = New System.Windows.Forms.Button
		Me._cmdF_121 = New System.Windows.Forms.Button
		Me._cmdF_120 = New System.Windows.Forms.Button
		Me._cmdF_119 = New System.Windows.Forms.Button
		Me._cmdF_118 = New System.Windows.Forms.Button
		Me._cmdF_117 = New System.Windows.Forms.Button
		Me._cmdF_116 = New System.Windows.Forms.Button
		Me._cmdF_115 = New System.Windows.Forms.Button
		Me._cmdF_114 = New System.Windows.Forms.Button
		Me._cmdAltF_112 = New System.Windows.Forms.Button
		Me._cmdCtrlF_112 = New System.Windows.Forms.Button
		Me._cmdShiftF_112 = New System.Windows.Forms.Button
		Me._lblTapesF_11 = New System.Windows.Forms.Label
		Me._lblTapesF_10 = New System.Windows.Forms.Label
		Me._lblTapesF_9 = New System.Windows.Forms.Label
		Me._lblTapesF_8 = New System.Windows.Forms.Label
		Me._lblTapesF_7 = New System.Windows.Forms.Label
		Me._lblTapesF_6 = New System.Windows.Forms.Label
		Me._lblTapesF_5 = New System.Windows.Forms.Label
		Me._lblTapesF_4 = New System.Windows.Forms.Label
		Me._lblTapesF_3 = New System.Windows.Forms.Label
		Me._lblTapesF_2 = New System.Windows.Forms.Label
		Me._lblTapesF_1 = New System.Windows.Forms.Label
		Me._lblTapesF_0 = New System.Windows.Forms.Label
		Me.lblAlt = New System.Windows.Forms.Label
		Me.lblCtrl = New System.Windows.Forms.Label
		Me.lblShift = New System.Windows.Forms.Label
		Me.fraCutKeyDisplay = New System.Windows.Forms.GroupBox
		Me.optCode = New System.Windows.Forms.RadioButton
		Me.optLabel = New System.Windows.Forms.RadioButton
		Me._SSTabConfig_TabPage2 = New System.Windows.Forms.TabPage
		Me.lblListTape = New System.Windows.Forms.Label
		Me.lblNewTape = New System.Windows.Forms.Label
		Me.cboNewTape = New System.Windows.Forms.ComboBox
		Me.lstTapeOther = New System.Windows.Forms.ListBox
		Me._SSTabConfig_TabPage3 = New System.Windows.Forms.TabPage
		Me.fraDisplay = New System.Windows.Forms.GroupBox
		Me.chkCA = New System.Windows.Forms.CheckBox
		Me.optLow = New System.Windows.Forms.RadioButton
		Me.optHigh = New System.Windows.Forms.RadioButton
		Me.chkLinkTicket = New System.Windows.Forms.CheckBox
		Me.chkFolder = New System.Windows.Forms.CheckBox
		Me.GMskTrans = New GXMask.GMask
		Me.lblNbTrans = New System.Windows.Forms.Label
		Me.lblPos = New System.Windows.Forms.Label
		Me.fraENTER = New System.Windows.Forms.GroupBox
		Me.chkChoiceSupport = New System.Windows.Forms.CheckBox
		Me.fraValidity = New System.Windows.Forms.GroupBox
		Me.GMskTicketQuantity = New GXMask.GMask
		Me.lblTicketQuantity = New System.Windows.Forms.Label
		Me.cmdDelete = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdSave = New System.Windows.Forms.Button
		Me.cmdAltF = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me.cmdCtrlF = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me.cmdF = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me.cmdShiftF = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me.lblTapesF = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.SSTabConfig.SuspendLayout()
		Me._SSTabConfig_TabPage0.SuspendLayout()
		Me.fraRepayment.SuspendLayout()
		Me.fraPrint.SuspendLayout()
		Me.fraInvoicing.SuspendLayout()
		CType(Me.GMskInvoicingCopies, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraCancel.SuspendLayout()
		CType(Me.mskTime, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraTransChange.SuspendLayout()
		Me.fraTomorrow.SuspendLayout()
		CType(Me.mskHour, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraDefault.SuspendLayout()
		CType(Me.GCboDefaultContractCustomer, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GcboDefaultUnit, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GcboDefaultPriceGroup, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._SSTabConfig_TabPage1.SuspendLayout()
		CType(Me.GcboCompany, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraKeyboard.SuspendLayout()
		Me.fraCutKeyDisplay.SuspendLayout()
		Me._SSTabConfig_TabPage2.SuspendLayout()
		Me._SSTabConfig_TabPage3.SuspendLayout()
		Me.fraDisplay.SuspendLayout()
		CType(Me.GMskTrans, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraENTER.SuspendLayout()
		Me.fraValidity.SuspendLayout()
		CType(Me.GMskTicketQuantity, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdAltF, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdCtrlF, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdF, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdShiftF, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lblTapesF, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'SSTabConfig
		'
		Me.SSTabConfig.Controls.Add(Me._SSTabConfig_TabPage0)
		Me.SSTabConfig.Controls.Add(Me._SSTabConfig_TabPage1)
		Me.SSTabConfig.Controls.Add(Me._SSTabConfig_TabPage2)
		Me.SSTabConfig.Controls.Add(Me._SSTabConfig_TabPage3)
		Me.SSTabConfig.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTabConfig.ItemSize = New System.Drawing.Size(42, 25)
		Me.SSTabConfig.Location = New System.Drawing.Point(10, 3)
		Me.SSTabConfig.Name = "SSTabConfig"
		Me.SSTabConfig.SelectedIndex = 0
		Me.SSTabConfig.Size = New System.Drawing.Size(778, 414)
		Me.SSTabConfig.TabIndex = 0
		'
		'_SSTabConfig_TabPage0
		'
		Me._SSTabConfig_TabPage0.Controls.Add(Me.fraRepayment)
		Me._SSTabConfig_TabPage0.Controls.Add(Me.fraPrint)
		Me._SSTabConfig_TabPage0.Controls.Add(Me.fraInvoicing)
		Me._SSTabConfig_TabPage0.Controls.Add(Me.fraCancel)
		Me._SSTabConfig_TabPage0.Controls.Add(Me.fraTransChange)
		Me._SSTabConfig_TabPage0.Controls.Add(Me.fraTomorrow)
		Me._SSTabConfig_TabPage0.Controls.Add(Me.fraDefault)
		Me._SSTabConfig_TabPage0.Location = New System.Drawing.Point(4, 29)
		Me._SSTabConfig_TabPage0.Name = "_SSTabConfig_TabPage0"
		Me._SSTabConfig_TabPage0.Size = New System.Drawing.Size(770, 381)
		Me._SSTabConfig_TabPage0.TabIndex = 0
		Me._SSTabConfig_TabPage0.Text = "&1 - Général"
		'
		'fraRepayment
		'
		Me.fraRepayment.BackColor = System.Drawing.SystemColors.Control
		Me.fraRepayment.Controls.Add(Me.chkAuto)
		Me.fraRepayment.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraRepayment.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraRepayment.Location = New System.Drawing.Point(16, 191)
		Me.fraRepayment.Name = "fraRepayment"
		Me.fraRepayment.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraRepayment.Size = New System.Drawing.Size(414, 39)
		Me.fraRepayment.TabIndex = 41
		Me.fraRepayment.TabStop = False
		Me.fraRepayment.Text = "Remboursement"
		'
		'chkAuto
		'
		Me.chkAuto.BackColor = System.Drawing.SystemColors.Control
		Me.chkAuto.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkAuto.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAuto.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAuto.Location = New System.Drawing.Point(6, 14)
		Me.chkAuto.Name = "chkAuto"
		Me.chkAuto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkAuto.Size = New System.Drawing.Size(183, 25)
		Me.chkAuto.TabIndex = 18
		Me.chkAuto.Text = "Automatique en espèces"
		Me.chkAuto.UseVisualStyleBackColor = False
		'
		'fraPrint
		'
		Me.fraPrint.BackColor = System.Drawing.SystemColors.Control
		Me.fraPrint.Controls.Add(Me.chkDuplicataAfterTickets)
		Me.fraPrint.Controls.Add(Me.chkAuFilDeLEau)
		Me.fraPrint.Controls.Add(Me.chkValidity)
		Me.fraPrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraPrint.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraPrint.Location = New System.Drawing.Point(451, 0)
		Me.fraPrint.Name = "fraPrint"
		Me.fraPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraPrint.Size = New System.Drawing.Size(315, 85)
		Me.fraPrint.TabIndex = 24
		Me.fraPrint.TabStop = False
		Me.fraPrint.Text = "Impression"
		'
		'chkDuplicataAfterTickets
		'
		Me.chkDuplicataAfterTickets.BackColor = System.Drawing.SystemColors.Control
		Me.chkDuplicataAfterTickets.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkDuplicataAfterTickets.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkDuplicataAfterTickets.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkDuplicataAfterTickets.Location = New System.Drawing.Point(10, 56)
		Me.chkDuplicataAfterTickets.Name = "chkDuplicataAfterTickets"
		Me.chkDuplicataAfterTickets.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkDuplicataAfterTickets.Size = New System.Drawing.Size(291, 21)
		Me.chkDuplicataAfterTickets.TabIndex = 130
		Me.chkDuplicataAfterTickets.Text = "Duplicata après série de titres"
		Me.chkDuplicataAfterTickets.UseVisualStyleBackColor = False
		'
		'chkAuFilDeLEau
		'
		Me.chkAuFilDeLEau.BackColor = System.Drawing.SystemColors.Control
		Me.chkAuFilDeLEau.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkAuFilDeLEau.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAuFilDeLEau.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAuFilDeLEau.Location = New System.Drawing.Point(10, 37)
		Me.chkAuFilDeLEau.Name = "chkAuFilDeLEau"
		Me.chkAuFilDeLEau.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkAuFilDeLEau.Size = New System.Drawing.Size(217, 19)
		Me.chkAuFilDeLEau.TabIndex = 26
		Me.chkAuFilDeLEau.Text = "Impression &immédiate"
		Me.chkAuFilDeLEau.UseVisualStyleBackColor = False
		'
		'chkValidity
		'
		Me.chkValidity.BackColor = System.Drawing.SystemColors.Control
		Me.chkValidity.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkValidity.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkValidity.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkValidity.Location = New System.Drawing.Point(10, 16)
		Me.chkValidity.Name = "chkValidity"
		Me.chkValidity.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkValidity.Size = New System.Drawing.Size(181, 20)
		Me.chkValidity.TabIndex = 25
		Me.chkValidity.Text = "Valide"
		Me.chkValidity.UseVisualStyleBackColor = False
		'
		'fraInvoicing
		'
		Me.fraInvoicing.BackColor = System.Drawing.SystemColors.Control
		Me.fraInvoicing.Controls.Add(Me.chkInvoicingWithKCNum)
		Me.fraInvoicing.Controls.Add(Me.chkInvoicingPrintDirect)
		Me.fraInvoicing.Controls.Add(Me.cboIQuality)
		Me.fraInvoicing.Controls.Add(Me.ChkInvoicing)
		Me.fraInvoicing.Controls.Add(Me.GMskInvoicingCopies)
		Me.fraInvoicing.Controls.Add(Me.lblInvoicingCopies)
		Me.fraInvoicing.Controls.Add(Me.lblInvoicingQuality)
		Me.fraInvoicing.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraInvoicing.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraInvoicing.Location = New System.Drawing.Point(451, 189)
		Me.fraInvoicing.Name = "fraInvoicing"
		Me.fraInvoicing.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraInvoicing.Size = New System.Drawing.Size(315, 141)
		Me.fraInvoicing.TabIndex = 33
		Me.fraInvoicing.TabStop = False
		Me.fraInvoicing.Text = "Bon de livraison"
		'
		'chkInvoicingWithKCNum
		'
		Me.chkInvoicingWithKCNum.AutoSize = True
		Me.chkInvoicingWithKCNum.Location = New System.Drawing.Point(10, 111)
		Me.chkInvoicingWithKCNum.Name = "chkInvoicingWithKCNum"
		Me.chkInvoicingWithKCNum.Size = New System.Drawing.Size(121, 20)
		Me.chkInvoicingWithKCNum.TabIndex = 40
		Me.chkInvoicingWithKCNum.Text = "With KC Number"
		Me.chkInvoicingWithKCNum.UseVisualStyleBackColor = True
		'
		'chkInvoicingPrintDirect
		'
		Me.chkInvoicingPrintDirect.BackColor = System.Drawing.SystemColors.Control
		Me.chkInvoicingPrintDirect.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkInvoicingPrintDirect.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkInvoicingPrintDirect.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkInvoicingPrintDirect.Location = New System.Drawing.Point(10, 64)
		Me.chkInvoicingPrintDirect.Name = "chkInvoicingPrintDirect"
		Me.chkInvoicingPrintDirect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkInvoicingPrintDirect.Size = New System.Drawing.Size(166, 19)
		Me.chkInvoicingPrintDirect.TabIndex = 37
		Me.chkInvoicingPrintDirect.Text = "Print without display"
		Me.chkInvoicingPrintDirect.UseVisualStyleBackColor = False
		'
		'cboIQuality
		'
		Me.cboIQuality.BackColor = System.Drawing.SystemColors.Window
		Me.cboIQuality.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboIQuality.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboIQuality.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboIQuality.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboIQuality.Location = New System.Drawing.Point(128, 16)
		Me.cboIQuality.Name = "cboIQuality"
		Me.cboIQuality.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboIQuality.Size = New System.Drawing.Size(178, 24)
		Me.cboIQuality.TabIndex = 35
		'
		'ChkInvoicing
		'
		Me.ChkInvoicing.BackColor = System.Drawing.SystemColors.Control
		Me.ChkInvoicing.Cursor = System.Windows.Forms.Cursors.Default
		Me.ChkInvoicing.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ChkInvoicing.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ChkInvoicing.Location = New System.Drawing.Point(10, 42)
		Me.ChkInvoicing.Name = "ChkInvoicing"
		Me.ChkInvoicing.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ChkInvoicing.Size = New System.Drawing.Size(254, 23)
		Me.ChkInvoicing.TabIndex = 36
		Me.ChkInvoicing.Text = "Bon de livraison automatique"
		Me.ChkInvoicing.UseVisualStyleBackColor = False
		'
		'GMskInvoicingCopies
		'
		Me.GMskInvoicingCopies.BackColor = System.Drawing.SystemColors.Window
		Me.GMskInvoicingCopies.BorderStyle = 1
		Me.GMskInvoicingCopies.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GMskInvoicingCopies.FontBold = False
        Me.GMskInvoicingCopies.FontSize = CType(10, Short)
		Me.GMskInvoicingCopies.GEnabled = True
		Me.GMskInvoicingCopies.Location = New System.Drawing.Point(185, 78)
		Me.GMskInvoicingCopies.Mask = "#"
        Me.GMskInvoicingCopies.MaxLength = CType(1, Short)
		Me.GMskInvoicingCopies.Name = "GMskInvoicingCopies"
		Me.GMskInvoicingCopies.PasswordChar = ""
		Me.GMskInvoicingCopies.PromptInclude = False
		Me.GMskInvoicingCopies.Size = New System.Drawing.Size(24, 23)
		Me.GMskInvoicingCopies.TabIndex = 39
		Me.GMskInvoicingCopies.UpperLower = True
		'
		'lblInvoicingCopies
		'
		Me.lblInvoicingCopies.AutoSize = True
		Me.lblInvoicingCopies.BackColor = System.Drawing.SystemColors.Control
		Me.lblInvoicingCopies.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblInvoicingCopies.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblInvoicingCopies.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblInvoicingCopies.Location = New System.Drawing.Point(16, 83)
		Me.lblInvoicingCopies.Name = "lblInvoicingCopies"
		Me.lblInvoicingCopies.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblInvoicingCopies.Size = New System.Drawing.Size(108, 16)
		Me.lblInvoicingCopies.TabIndex = 38
		Me.lblInvoicingCopies.Text = "Number of copies"
		'
		'lblInvoicingQuality
		'
		Me.lblInvoicingQuality.AutoSize = True
		Me.lblInvoicingQuality.BackColor = System.Drawing.SystemColors.Control
		Me.lblInvoicingQuality.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblInvoicingQuality.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblInvoicingQuality.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblInvoicingQuality.Location = New System.Drawing.Point(10, 19)
		Me.lblInvoicingQuality.Name = "lblInvoicingQuality"
		Me.lblInvoicingQuality.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblInvoicingQuality.Size = New System.Drawing.Size(103, 16)
		Me.lblInvoicingQuality.TabIndex = 34
		Me.lblInvoicingQuality.Text = "Format/Qualité :"
		'
		'fraCancel
		'
		Me.fraCancel.BackColor = System.Drawing.SystemColors.Control
		Me.fraCancel.Controls.Add(Me.chkCancelLinkTicketWithMainTicket)
		Me.fraCancel.Controls.Add(Me.mskTime)
		Me.fraCancel.Controls.Add(Me.lblTime)
		Me.fraCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraCancel.Location = New System.Drawing.Point(451, 101)
		Me.fraCancel.Name = "fraCancel"
		Me.fraCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraCancel.Size = New System.Drawing.Size(315, 73)
		Me.fraCancel.TabIndex = 27
		Me.fraCancel.TabStop = False
		Me.fraCancel.Text = "Annulation"
		'
		'chkCancelLinkTicketWithMainTicket
		'
		Me.chkCancelLinkTicketWithMainTicket.BackColor = System.Drawing.SystemColors.Control
		Me.chkCancelLinkTicketWithMainTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCancelLinkTicketWithMainTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkCancelLinkTicketWithMainTicket.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkCancelLinkTicketWithMainTicket.Location = New System.Drawing.Point(10, 48)
		Me.chkCancelLinkTicketWithMainTicket.Name = "chkCancelLinkTicketWithMainTicket"
		Me.chkCancelLinkTicketWithMainTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCancelLinkTicketWithMainTicket.Size = New System.Drawing.Size(297, 23)
		Me.chkCancelLinkTicketWithMainTicket.TabIndex = 131
		Me.chkCancelLinkTicketWithMainTicket.Text = "Titres liés séparés annulés avec titre principal"
		Me.chkCancelLinkTicketWithMainTicket.UseVisualStyleBackColor = False
		'
		'mskTime
		'
		Me.mskTime.BackColor = System.Drawing.SystemColors.Window
		Me.mskTime.BorderStyle = 1
		Me.mskTime.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskTime.FontBold = False
        Me.mskTime.FontSize = CType(10, Short)
		Me.mskTime.GEnabled = True
		Me.mskTime.Location = New System.Drawing.Point(95, 16)
		Me.mskTime.Mask = "##:##:##"
        Me.mskTime.MaxLength = CType(0, Short)
		Me.mskTime.Name = "mskTime"
		Me.mskTime.PasswordChar = ""
		Me.mskTime.PromptInclude = True
		Me.mskTime.Size = New System.Drawing.Size(97, 23)
		Me.mskTime.TabIndex = 29
		Me.mskTime.UpperLower = True
		'
		'lblTime
		'
		Me.lblTime.AutoSize = True
		Me.lblTime.BackColor = System.Drawing.SystemColors.Control
		Me.lblTime.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTime.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTime.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTime.Location = New System.Drawing.Point(10, 20)
		Me.lblTime.Name = "lblTime"
		Me.lblTime.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTime.Size = New System.Drawing.Size(51, 16)
		Me.lblTime.TabIndex = 28
		Me.lblTime.Text = "Durée :"
		'
		'fraTransChange
		'
		Me.fraTransChange.BackColor = System.Drawing.SystemColors.Control
		Me.fraTransChange.Controls.Add(Me.chkAllowCreateClient)
		Me.fraTransChange.Controls.Add(Me.optOneOperation)
		Me.fraTransChange.Controls.Add(Me.optSeveralOperation)
		Me.fraTransChange.Controls.Add(Me.chkAllowUpdateClient)
		Me.fraTransChange.Controls.Add(Me.chkChange)
		Me.fraTransChange.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraTransChange.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraTransChange.Location = New System.Drawing.Point(16, 227)
		Me.fraTransChange.Name = "fraTransChange"
		Me.fraTransChange.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraTransChange.Size = New System.Drawing.Size(412, 144)
		Me.fraTransChange.TabIndex = 19
		Me.fraTransChange.TabStop = False
		Me.fraTransChange.Text = "Client"
		'
		'chkAllowCreateClient
		'
		Me.chkAllowCreateClient.BackColor = System.Drawing.SystemColors.Control
		Me.chkAllowCreateClient.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkAllowCreateClient.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAllowCreateClient.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAllowCreateClient.Location = New System.Drawing.Point(16, 68)
		Me.chkAllowCreateClient.Name = "chkAllowCreateClient"
		Me.chkAllowCreateClient.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkAllowCreateClient.Size = New System.Drawing.Size(323, 19)
		Me.chkAllowCreateClient.TabIndex = 129
		Me.chkAllowCreateClient.Text = "Création de client autorisée"
		Me.chkAllowCreateClient.UseVisualStyleBackColor = False
		'
		'optOneOperation
		'
		Me.optOneOperation.BackColor = System.Drawing.SystemColors.Control
		Me.optOneOperation.Cursor = System.Windows.Forms.Cursors.Default
		Me.optOneOperation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optOneOperation.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optOneOperation.Location = New System.Drawing.Point(16, 93)
		Me.optOneOperation.Name = "optOneOperation"
		Me.optOneOperation.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optOneOperation.Size = New System.Drawing.Size(240, 19)
		Me.optOneOperation.TabIndex = 22
		Me.optOneOperation.TabStop = True
		Me.optOneOperation.Text = "une seule opération de vente/client"
		Me.optOneOperation.UseVisualStyleBackColor = False
		'
		'optSeveralOperation
		'
		Me.optSeveralOperation.BackColor = System.Drawing.SystemColors.Control
		Me.optSeveralOperation.Cursor = System.Windows.Forms.Cursors.Default
		Me.optSeveralOperation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optSeveralOperation.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optSeveralOperation.Location = New System.Drawing.Point(16, 118)
		Me.optSeveralOperation.Name = "optSeveralOperation"
		Me.optSeveralOperation.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optSeveralOperation.Size = New System.Drawing.Size(247, 19)
		Me.optSeveralOperation.TabIndex = 23
		Me.optSeveralOperation.TabStop = True
		Me.optSeveralOperation.Text = "plusieurs opérations de vente/client"
		Me.optSeveralOperation.UseVisualStyleBackColor = False
		'
		'chkAllowUpdateClient
		'
		Me.chkAllowUpdateClient.BackColor = System.Drawing.SystemColors.Control
		Me.chkAllowUpdateClient.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkAllowUpdateClient.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAllowUpdateClient.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAllowUpdateClient.Location = New System.Drawing.Point(16, 43)
		Me.chkAllowUpdateClient.Name = "chkAllowUpdateClient"
		Me.chkAllowUpdateClient.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkAllowUpdateClient.Size = New System.Drawing.Size(323, 19)
		Me.chkAllowUpdateClient.TabIndex = 21
		Me.chkAllowUpdateClient.Text = "Modification de client autorisée"
		Me.chkAllowUpdateClient.UseVisualStyleBackColor = False
		'
		'chkChange
		'
		Me.chkChange.BackColor = System.Drawing.SystemColors.Control
		Me.chkChange.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkChange.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkChange.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkChange.Location = New System.Drawing.Point(16, 18)
		Me.chkChange.Name = "chkChange"
		Me.chkChange.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkChange.Size = New System.Drawing.Size(323, 19)
		Me.chkChange.TabIndex = 20
		Me.chkChange.Text = "Changement de client en cours de transaction"
		Me.chkChange.UseVisualStyleBackColor = False
		'
		'fraTomorrow
		'
		Me.fraTomorrow.BackColor = System.Drawing.SystemColors.Control
		Me.fraTomorrow.Controls.Add(Me.ChkReturn)
		Me.fraTomorrow.Controls.Add(Me.mskHour)
		Me.fraTomorrow.Controls.Add(Me.lblHour)
		Me.fraTomorrow.Controls.Add(Me.lblFrom)
		Me.fraTomorrow.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraTomorrow.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraTomorrow.Location = New System.Drawing.Point(16, 126)
		Me.fraTomorrow.Name = "fraTomorrow"
		Me.fraTomorrow.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraTomorrow.Size = New System.Drawing.Size(414, 63)
		Me.fraTomorrow.TabIndex = 9
		Me.fraTomorrow.TabStop = False
		Me.fraTomorrow.Text = "Date de début de validité"
		'
		'ChkReturn
		'
		Me.ChkReturn.BackColor = System.Drawing.SystemColors.Control
		Me.ChkReturn.Cursor = System.Windows.Forms.Cursors.Default
		Me.ChkReturn.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ChkReturn.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ChkReturn.Location = New System.Drawing.Point(8, 17)
		Me.ChkReturn.Name = "ChkReturn"
		Me.ChkReturn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ChkReturn.Size = New System.Drawing.Size(280, 19)
		Me.ChkReturn.TabIndex = 10
		Me.ChkReturn.Text = "Retour automatique à  la date du jour"
		Me.ChkReturn.UseVisualStyleBackColor = False
		'
		'mskHour
		'
		Me.mskHour.BackColor = System.Drawing.SystemColors.Window
		Me.mskHour.BorderStyle = 1
		Me.mskHour.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskHour.FontBold = False
        Me.mskHour.FontSize = CType(10, Short)
		Me.mskHour.GEnabled = True
		Me.mskHour.Location = New System.Drawing.Point(258, 36)
		Me.mskHour.Mask = "##:##:##"
        Me.mskHour.MaxLength = CType(0, Short)
		Me.mskHour.Name = "mskHour"
		Me.mskHour.PasswordChar = ""
		Me.mskHour.PromptInclude = True
		Me.mskHour.Size = New System.Drawing.Size(97, 23)
		Me.mskHour.TabIndex = 12
		Me.mskHour.UpperLower = True
		'
		'lblHour
		'
		Me.lblHour.AutoSize = True
		Me.lblHour.BackColor = System.Drawing.SystemColors.Control
		Me.lblHour.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblHour.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblHour.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblHour.Location = New System.Drawing.Point(364, 39)
		Me.lblHour.Name = "lblHour"
		Me.lblHour.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblHour.Size = New System.Drawing.Size(41, 16)
		Me.lblHour.TabIndex = 13
		Me.lblHour.Text = "heure"
		'
		'lblFrom
		'
		Me.lblFrom.AutoSize = True
		Me.lblFrom.BackColor = System.Drawing.SystemColors.Control
		Me.lblFrom.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFrom.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFrom.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFrom.Location = New System.Drawing.Point(8, 39)
		Me.lblFrom.Name = "lblFrom"
		Me.lblFrom.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFrom.Size = New System.Drawing.Size(221, 16)
		Me.lblFrom.TabIndex = 11
		Me.lblFrom.Text = "Vente pour le lendemain à partir de :"
		'
		'fraDefault
		'
		Me.fraDefault.BackColor = System.Drawing.SystemColors.Control
		Me.fraDefault.Controls.Add(Me.chkDeposit)
		Me.fraDefault.Controls.Add(Me.GCboDefaultContractCustomer)
		Me.fraDefault.Controls.Add(Me.GcboDefaultUnit)
		Me.fraDefault.Controls.Add(Me.GcboDefaultPriceGroup)
		Me.fraDefault.Controls.Add(Me.lblUnit)
		Me.fraDefault.Controls.Add(Me.lblPriceGroup)
		Me.fraDefault.Controls.Add(Me.lblContractCustomer)
		Me.fraDefault.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraDefault.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraDefault.Location = New System.Drawing.Point(15, 0)
		Me.fraDefault.Name = "fraDefault"
		Me.fraDefault.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraDefault.Size = New System.Drawing.Size(413, 124)
		Me.fraDefault.TabIndex = 1
		Me.fraDefault.TabStop = False
		Me.fraDefault.Text = "Paramètres par défaut"
		'
		'chkDeposit
		'
		Me.chkDeposit.BackColor = System.Drawing.SystemColors.Control
		Me.chkDeposit.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkDeposit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkDeposit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkDeposit.Location = New System.Drawing.Point(8, 99)
		Me.chkDeposit.Name = "chkDeposit"
		Me.chkDeposit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkDeposit.Size = New System.Drawing.Size(139, 21)
		Me.chkDeposit.TabIndex = 8
		Me.chkDeposit.Text = "Dépôt"
		Me.chkDeposit.UseVisualStyleBackColor = False
		'
		'GCboDefaultContractCustomer
		'
		Me.GCboDefaultContractCustomer.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.GCboDefaultContractCustomer.BoundColumn = Nothing
		Me.GCboDefaultContractCustomer.BoundText = ""
		Me.GCboDefaultContractCustomer.DSN = Nothing
        Me.GCboDefaultContractCustomer.FontSize = CType(10, Short)
		Me.GCboDefaultContractCustomer.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.GCboDefaultContractCustomer.GEnabled = True
		Me.GCboDefaultContractCustomer.ListField = Nothing
		Me.GCboDefaultContractCustomer.Location = New System.Drawing.Point(136, 18)
		Me.GCboDefaultContractCustomer.Mask = Nothing
        Me.GCboDefaultContractCustomer.MaxLength = CType(5, Short)
		Me.GCboDefaultContractCustomer.Name = "GCboDefaultContractCustomer"
		Me.GCboDefaultContractCustomer.SelectedIndex = -1
		Me.GCboDefaultContractCustomer.Size = New System.Drawing.Size(271, 27)
		Me.GCboDefaultContractCustomer.SQL = Nothing
		Me.GCboDefaultContractCustomer.TabIndex = 3
		Me.GCboDefaultContractCustomer.Tabul = True
		Me.GCboDefaultContractCustomer.TextProportion = 0.21
		Me.GCboDefaultContractCustomer.UpperLower = False
		Me.GCboDefaultContractCustomer.VisibleText = True
		'
		'GcboDefaultUnit
		'
		Me.GcboDefaultUnit.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.GcboDefaultUnit.BoundColumn = Nothing
		Me.GcboDefaultUnit.BoundText = ""
		Me.GcboDefaultUnit.DSN = Nothing
        Me.GcboDefaultUnit.FontSize = CType(10, Short)
		Me.GcboDefaultUnit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.GcboDefaultUnit.GEnabled = True
		Me.GcboDefaultUnit.ListField = Nothing
		Me.GcboDefaultUnit.Location = New System.Drawing.Point(136, 72)
		Me.GcboDefaultUnit.Mask = Nothing
        Me.GcboDefaultUnit.MaxLength = CType(5, Short)
		Me.GcboDefaultUnit.Name = "GcboDefaultUnit"
		Me.GcboDefaultUnit.SelectedIndex = -1
		Me.GcboDefaultUnit.Size = New System.Drawing.Size(271, 27)
		Me.GcboDefaultUnit.SQL = Nothing
		Me.GcboDefaultUnit.TabIndex = 7
		Me.GcboDefaultUnit.Tabul = True
		Me.GcboDefaultUnit.TextProportion = 0.21
		Me.GcboDefaultUnit.UpperLower = False
		Me.GcboDefaultUnit.VisibleText = True
		'
		'GcboDefaultPriceGroup
		'
		Me.GcboDefaultPriceGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.GcboDefaultPriceGroup.BoundColumn = Nothing
		Me.GcboDefaultPriceGroup.BoundText = ""
		Me.GcboDefaultPriceGroup.DSN = Nothing
        Me.GcboDefaultPriceGroup.FontSize = CType(10, Short)
		Me.GcboDefaultPriceGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.GcboDefaultPriceGroup.GEnabled = True
		Me.GcboDefaultPriceGroup.ListField = Nothing
		Me.GcboDefaultPriceGroup.Location = New System.Drawing.Point(136, 45)
		Me.GcboDefaultPriceGroup.Mask = Nothing
        Me.GcboDefaultPriceGroup.MaxLength = CType(5, Short)
		Me.GcboDefaultPriceGroup.Name = "GcboDefaultPriceGroup"
		Me.GcboDefaultPriceGroup.SelectedIndex = -1
		Me.GcboDefaultPriceGroup.Size = New System.Drawing.Size(271, 27)
		Me.GcboDefaultPriceGroup.SQL = Nothing
		Me.GcboDefaultPriceGroup.TabIndex = 5
		Me.GcboDefaultPriceGroup.Tabul = True
		Me.GcboDefaultPriceGroup.TextProportion = 0.21
		Me.GcboDefaultPriceGroup.UpperLower = False
		Me.GcboDefaultPriceGroup.VisibleText = True
		'
		'lblUnit
		'
		Me.lblUnit.BackColor = System.Drawing.SystemColors.Control
		Me.lblUnit.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUnit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUnit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUnit.Location = New System.Drawing.Point(8, 77)
		Me.lblUnit.Name = "lblUnit"
		Me.lblUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUnit.Size = New System.Drawing.Size(105, 17)
		Me.lblUnit.TabIndex = 6
		Me.lblUnit.Text = "Unité d'usage :"
		'
		'lblPriceGroup
		'
		Me.lblPriceGroup.BackColor = System.Drawing.SystemColors.Control
		Me.lblPriceGroup.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPriceGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPriceGroup.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPriceGroup.Location = New System.Drawing.Point(8, 50)
		Me.lblPriceGroup.Name = "lblPriceGroup"
		Me.lblPriceGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPriceGroup.Size = New System.Drawing.Size(105, 17)
		Me.lblPriceGroup.TabIndex = 4
		Me.lblPriceGroup.Text = "Groupe tarifaire:"
		'
		'lblContractCustomer
		'
		Me.lblContractCustomer.AutoSize = True
		Me.lblContractCustomer.BackColor = System.Drawing.SystemColors.Control
		Me.lblContractCustomer.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblContractCustomer.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblContractCustomer.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblContractCustomer.Location = New System.Drawing.Point(8, 23)
		Me.lblContractCustomer.Name = "lblContractCustomer"
		Me.lblContractCustomer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblContractCustomer.Size = New System.Drawing.Size(113, 16)
		Me.lblContractCustomer.TabIndex = 2
		Me.lblContractCustomer.Text = "Client en compte :"
		'
		'_SSTabConfig_TabPage1
		'
		Me._SSTabConfig_TabPage1.Controls.Add(Me.lblCompany)
		Me._SSTabConfig_TabPage1.Controls.Add(Me.GcboCompany)
		Me._SSTabConfig_TabPage1.Controls.Add(Me.fraKeyboard)
		Me._SSTabConfig_TabPage1.Controls.Add(Me.fraCutKeyDisplay)
		Me._SSTabConfig_TabPage1.Location = New System.Drawing.Point(4, 29)
		Me._SSTabConfig_TabPage1.Name = "_SSTabConfig_TabPage1"
		Me._SSTabConfig_TabPage1.Size = New System.Drawing.Size(770, 381)
		Me._SSTabConfig_TabPage1.TabIndex = 1
		Me._SSTabConfig_TabPage1.Text = "&2 - Raccourcis titres/grpes tarifaires"
		'
		'lblCompany
		'
		Me.lblCompany.BackColor = System.Drawing.SystemColors.Control
		Me.lblCompany.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCompany.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCompany.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCompany.Location = New System.Drawing.Point(80, 28)
		Me.lblCompany.Name = "lblCompany"
		Me.lblCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCompany.Size = New System.Drawing.Size(69, 21)
		Me.lblCompany.TabIndex = 42
		Me.lblCompany.Text = "Exploitant :"
		'
		'GcboCompany
		'
		Me.GcboCompany.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.GcboCompany.BoundColumn = Nothing
		Me.GcboCompany.BoundText = ""
		Me.GcboCompany.DSN = Nothing
        Me.GcboCompany.FontSize = CType(10, Short)
		Me.GcboCompany.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.GcboCompany.GEnabled = True
		Me.GcboCompany.ListField = Nothing
		Me.GcboCompany.Location = New System.Drawing.Point(164, 24)
		Me.GcboCompany.Mask = Nothing
        Me.GcboCompany.MaxLength = CType(0, Short)
		Me.GcboCompany.Name = "GcboCompany"
		Me.GcboCompany.SelectedIndex = -1
		Me.GcboCompany.Size = New System.Drawing.Size(317, 29)
		Me.GcboCompany.SQL = Nothing
		Me.GcboCompany.TabIndex = 43
		Me.GcboCompany.Tabul = True
		Me.GcboCompany.TextProportion = 0.16
		Me.GcboCompany.UpperLower = True
		Me.GcboCompany.VisibleText = True
		'
		'fraKeyboard
		'
		Me.fraKeyboard.BackColor = System.Drawing.SystemColors.Control
		Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_114)
		Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_123)
		Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_122)
		Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_121)
		Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_120)
		Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_119)
		Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_118)
		Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_117)
		Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_116)
		Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_115)
		Me.fraKeyboard.Controls.Add(Me._cmdAltF_113)
		Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_113)
		Me.fraKeyboard.Controls.Add(Me._cmdF_112)
		Me.fraKeyboard.Controls.Add(Me._cmdF_113)
		Me.fraKeyboard.Controls.Add(Me._cmdAltF_123)
		Me.fraKeyboard.Controls.Add(Me._cmdAltF_122)
		Me.fraKeyboard.Controls.Add(Me._cmdAltF_121)
		Me.fraKeyboard.Controls.Add(Me._cmdAltF_120)
		Me.fraKeyboard.Controls.Add(Me._cmdAltF_119)
		Me.fraKeyboard.Controls.Add(Me._cmdAltF_118)
		Me.fraKeyboard.Controls.Add(Me._cmdAltF_117)
		Me.fraKeyboard.Controls.Add(Me._cmdAltF_116)
		Me.fraKeyboard.Controls.Add(Me._cmdAltF_115)
		Me.fraKeyboard.Controls.Add(Me._cmdAltF_114)
		Me.fraKeyboard.Controls.Add(Me._cmdShiftF_123)
		Me.fraKeyboard.Controls.Add(Me._cmdShiftF_122)
		Me.fraKeyboard.Controls.Add(Me._cmdShiftF_121)
		Me.fraKeyboard.Controls.Add(Me._cmdShiftF_120)
		Me.fraKeyboard.Controls.Add(Me._cmdShiftF_119)
		Me.fraKeyboard.Controls.Add(Me._cmdShiftF_118)
		Me.fraKeyboard.Controls.Add(Me._cmdShiftF_117)
		Me.fraKeyboard.Controls.Add(Me._cmdShiftF_116)
		Me.fraKeyboard.Controls.Add(Me._cmdShiftF_115)
		Me.fraKeyboard.Controls.Add(Me._cmdShiftF_114)
		Me.fraKeyboard.Controls.Add(Me._cmdShiftF_113)
		Me.fraKeyboard.Controls.Add(Me._cmdF_123)
		Me.fraKeyboard.Controls.Add(Me._cmdF_122)
		Me.fraKeyboard.Controls.Add(Me._cmdF_121)
		Me.fraKeyboard.Controls.Add(Me._cmdF_120)
		Me.fraKeyboard.Controls.Add(Me._cmdF_119)
		Me.fraKeyboard.Controls.Add(Me._cmdF_118)
		Me.fraKeyboard.Controls.Add(Me._cmdF_117)
		Me.fraKeyboard.Controls.Add(Me._cmdF_116)
		Me.fraKeyboard.Controls.Add(Me._cmdF_115)
		Me.fraKeyboard.Controls.Add(Me._cmdF_114)
		Me.fraKeyboard.Controls.Add(Me._cmdAltF_112)
		Me.fraKeyboard.Controls.Add(Me._cmdCtrlF_112)
		Me.fraKeyboard.Controls.Add(Me._cmdShiftF_112)
		Me.fraKeyboard.Controls.Add(Me._lblTapesF_11)
		Me.fraKeyboard.Controls.Add(Me._lblTapesF_10)
		Me.fraKeyboard.Controls.Add(Me._lblTapesF_9)
		Me.fraKeyboard.Controls.Add(Me._lblTapesF_8)
		Me.fraKeyboard.Controls.Add(Me._lblTapesF_7)
		Me.fraKeyboard.Controls.Add(Me._lblTapesF_6)
		Me.fraKeyboard.Controls.Add(Me._lblTapesF_5)
		Me.fraKeyboard.Controls.Add(Me._lblTapesF_4)
		Me.fraKeyboard.Controls.Add(Me._lblTapesF_3)
		Me.fraKeyboard.Controls.Add(Me._lblTapesF_2)
		Me.fraKeyboard.Controls.Add(Me._lblTapesF_1)
		Me.fraKeyboard.Controls.Add(Me._lblTapesF_0)
		Me.fraKeyboard.Controls.Add(Me.lblAlt)
		Me.fraKeyboard.Controls.Add(Me.lblCtrl)
		Me.fraKeyboard.Controls.Add(Me.lblShift)
		Me.fraKeyboard.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraKeyboard.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraKeyboard.Location = New System.Drawing.Point(11, 80)
		Me.fraKeyboard.Name = "fraKeyboard"
		Me.fraKeyboard.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraKeyboard.Size = New System.Drawing.Size(762, 185)
		Me.fraKeyboard.TabIndex = 44
		Me.fraKeyboard.TabStop = False
		'
		'_cmdCtrlF_114
		'
		Me._cmdCtrlF_114.BackColor = System.Drawing.SystemColors.Control
		Me._cmdCtrlF_114.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdCtrlF_114.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdCtrlF_114.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_114, CType(114, Short))
		Me._cmdCtrlF_114.Location = New System.Drawing.Point(168, 103)
		Me._cmdCtrlF_114.Name = "_cmdCtrlF_114"
		Me._cmdCtrlF_114.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdCtrlF_114.Size = New System.Drawing.Size(53, 33)
		Me._cmdCtrlF_114.TabIndex = 85
		Me._cmdCtrlF_114.UseVisualStyleBackColor = True
		'
		'_cmdCtrlF_123
		'
		Me._cmdCtrlF_123.BackColor = System.Drawing.SystemColors.Control
		Me._cmdCtrlF_123.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdCtrlF_123.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdCtrlF_123.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_123, CType(123, Short))
		Me._cmdCtrlF_123.Location = New System.Drawing.Point(672, 103)
		Me._cmdCtrlF_123.Name = "_cmdCtrlF_123"
		Me._cmdCtrlF_123.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdCtrlF_123.Size = New System.Drawing.Size(53, 33)
		Me._cmdCtrlF_123.TabIndex = 94
		Me._cmdCtrlF_123.UseVisualStyleBackColor = True
		'
		'_cmdCtrlF_122
		'
		Me._cmdCtrlF_122.BackColor = System.Drawing.SystemColors.Control
		Me._cmdCtrlF_122.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdCtrlF_122.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdCtrlF_122.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_122, CType(122, Short))
		Me._cmdCtrlF_122.Location = New System.Drawing.Point(616, 103)
		Me._cmdCtrlF_122.Name = "_cmdCtrlF_122"
		Me._cmdCtrlF_122.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdCtrlF_122.Size = New System.Drawing.Size(53, 33)
		Me._cmdCtrlF_122.TabIndex = 93
		Me._cmdCtrlF_122.UseVisualStyleBackColor = True
		'
		'_cmdCtrlF_121
		'
		Me._cmdCtrlF_121.BackColor = System.Drawing.SystemColors.Control
		Me._cmdCtrlF_121.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdCtrlF_121.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdCtrlF_121.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_121, CType(121, Short))
		Me._cmdCtrlF_121.Location = New System.Drawing.Point(560, 103)
		Me._cmdCtrlF_121.Name = "_cmdCtrlF_121"
		Me._cmdCtrlF_121.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdCtrlF_121.Size = New System.Drawing.Size(53, 33)
		Me._cmdCtrlF_121.TabIndex = 92
		Me._cmdCtrlF_121.UseVisualStyleBackColor = True
		'
		'_cmdCtrlF_120
		'
		Me._cmdCtrlF_120.BackColor = System.Drawing.SystemColors.Control
		Me._cmdCtrlF_120.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdCtrlF_120.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdCtrlF_120.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_120, CType(120, Short))
		Me._cmdCtrlF_120.Location = New System.Drawing.Point(504, 103)
		Me._cmdCtrlF_120.Name = "_cmdCtrlF_120"
		Me._cmdCtrlF_120.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdCtrlF_120.Size = New System.Drawing.Size(53, 33)
		Me._cmdCtrlF_120.TabIndex = 91
		Me._cmdCtrlF_120.UseVisualStyleBackColor = True
		'
		'_cmdCtrlF_119
		'
		Me._cmdCtrlF_119.BackColor = System.Drawing.SystemColors.Control
		Me._cmdCtrlF_119.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdCtrlF_119.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdCtrlF_119.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_119, CType(119, Short))
		Me._cmdCtrlF_119.Location = New System.Drawing.Point(448, 103)
		Me._cmdCtrlF_119.Name = "_cmdCtrlF_119"
		Me._cmdCtrlF_119.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdCtrlF_119.Size = New System.Drawing.Size(53, 33)
		Me._cmdCtrlF_119.TabIndex = 90
		Me._cmdCtrlF_119.UseVisualStyleBackColor = True
		'
		'_cmdCtrlF_118
		'
		Me._cmdCtrlF_118.BackColor = System.Drawing.SystemColors.Control
		Me._cmdCtrlF_118.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdCtrlF_118.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdCtrlF_118.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_118, CType(118, Short))
		Me._cmdCtrlF_118.Location = New System.Drawing.Point(392, 103)
		Me._cmdCtrlF_118.Name = "_cmdCtrlF_118"
		Me._cmdCtrlF_118.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdCtrlF_118.Size = New System.Drawing.Size(53, 33)
		Me._cmdCtrlF_118.TabIndex = 89
		Me._cmdCtrlF_118.UseVisualStyleBackColor = True
		'
		'_cmdCtrlF_117
		'
		Me._cmdCtrlF_117.BackColor = System.Drawing.SystemColors.Control
		Me._cmdCtrlF_117.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdCtrlF_117.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdCtrlF_117.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_117, CType(117, Short))
		Me._cmdCtrlF_117.Location = New System.Drawing.Point(336, 103)
		Me._cmdCtrlF_117.Name = "_cmdCtrlF_117"
		Me._cmdCtrlF_117.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdCtrlF_117.Size = New System.Drawing.Size(53, 33)
		Me._cmdCtrlF_117.TabIndex = 88
		Me._cmdCtrlF_117.UseVisualStyleBackColor = True
		'
		'_cmdCtrlF_116
		'
		Me._cmdCtrlF_116.BackColor = System.Drawing.SystemColors.Control
		Me._cmdCtrlF_116.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdCtrlF_116.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdCtrlF_116.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_116, CType(116, Short))
		Me._cmdCtrlF_116.Location = New System.Drawing.Point(280, 103)
		Me._cmdCtrlF_116.Name = "_cmdCtrlF_116"
		Me._cmdCtrlF_116.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdCtrlF_116.Size = New System.Drawing.Size(53, 33)
		Me._cmdCtrlF_116.TabIndex = 87
		Me._cmdCtrlF_116.UseVisualStyleBackColor = True
		'
		'_cmdCtrlF_115
		'
		Me._cmdCtrlF_115.BackColor = System.Drawing.SystemColors.Control
		Me._cmdCtrlF_115.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdCtrlF_115.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdCtrlF_115.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_115, CType(115, Short))
		Me._cmdCtrlF_115.Location = New System.Drawing.Point(224, 103)
		Me._cmdCtrlF_115.Name = "_cmdCtrlF_115"
		Me._cmdCtrlF_115.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdCtrlF_115.Size = New System.Drawing.Size(53, 33)
		Me._cmdCtrlF_115.TabIndex = 86
		Me._cmdCtrlF_115.UseVisualStyleBackColor = True
		'
		'_cmdAltF_113
		'
		Me._cmdAltF_113.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAltF_113.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAltF_113.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAltF_113.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAltF.SetIndex(Me._cmdAltF_113, CType(113, Short))
		Me._cmdAltF_113.Location = New System.Drawing.Point(112, 139)
		Me._cmdAltF_113.Name = "_cmdAltF_113"
		Me._cmdAltF_113.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAltF_113.Size = New System.Drawing.Size(53, 33)
		Me._cmdAltF_113.TabIndex = 97
		Me._cmdAltF_113.UseVisualStyleBackColor = True
		'
		'_cmdCtrlF_113
		'
		Me._cmdCtrlF_113.BackColor = System.Drawing.SystemColors.Control
		Me._cmdCtrlF_113.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdCtrlF_113.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdCtrlF_113.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_113, CType(113, Short))
		Me._cmdCtrlF_113.Location = New System.Drawing.Point(112, 103)
		Me._cmdCtrlF_113.Name = "_cmdCtrlF_113"
		Me._cmdCtrlF_113.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdCtrlF_113.Size = New System.Drawing.Size(53, 33)
		Me._cmdCtrlF_113.TabIndex = 84
		Me._cmdCtrlF_113.UseVisualStyleBackColor = True
		'
		'_cmdF_112
		'
		Me._cmdF_112.BackColor = System.Drawing.SystemColors.Control
		Me._cmdF_112.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdF_112.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdF_112.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdF.SetIndex(Me._cmdF_112, CType(112, Short))
		Me._cmdF_112.Location = New System.Drawing.Point(56, 31)
		Me._cmdF_112.Name = "_cmdF_112"
		Me._cmdF_112.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdF_112.Size = New System.Drawing.Size(53, 33)
		Me._cmdF_112.TabIndex = 46
		Me._cmdF_112.UseVisualStyleBackColor = True
		'
		'_cmdF_113
		'
		Me._cmdF_113.BackColor = System.Drawing.SystemColors.Control
		Me._cmdF_113.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdF_113.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdF_113.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdF.SetIndex(Me._cmdF_113, CType(113, Short))
		Me._cmdF_113.Location = New System.Drawing.Point(112, 31)
		Me._cmdF_113.Name = "_cmdF_113"
		Me._cmdF_113.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdF_113.Size = New System.Drawing.Size(53, 33)
		Me._cmdF_113.TabIndex = 48
		Me._cmdF_113.UseVisualStyleBackColor = True
		'
		'_cmdAltF_123
		'
		Me._cmdAltF_123.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAltF_123.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAltF_123.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAltF_123.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAltF.SetIndex(Me._cmdAltF_123, CType(123, Short))
		Me._cmdAltF_123.Location = New System.Drawing.Point(672, 139)
		Me._cmdAltF_123.Name = "_cmdAltF_123"
		Me._cmdAltF_123.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAltF_123.Size = New System.Drawing.Size(53, 33)
		Me._cmdAltF_123.TabIndex = 107
		Me._cmdAltF_123.UseVisualStyleBackColor = True
		'
		'_cmdAltF_122
		'
		Me._cmdAltF_122.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAltF_122.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAltF_122.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAltF_122.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAltF.SetIndex(Me._cmdAltF_122, CType(122, Short))
		Me._cmdAltF_122.Location = New System.Drawing.Point(616, 139)
		Me._cmdAltF_122.Name = "_cmdAltF_122"
		Me._cmdAltF_122.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAltF_122.Size = New System.Drawing.Size(53, 33)
		Me._cmdAltF_122.TabIndex = 106
		Me._cmdAltF_122.UseVisualStyleBackColor = True
		'
		'_cmdAltF_121
		'
		Me._cmdAltF_121.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAltF_121.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAltF_121.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAltF_121.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAltF.SetIndex(Me._cmdAltF_121, CType(121, Short))
		Me._cmdAltF_121.Location = New System.Drawing.Point(560, 139)
		Me._cmdAltF_121.Name = "_cmdAltF_121"
		Me._cmdAltF_121.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAltF_121.Size = New System.Drawing.Size(53, 33)
		Me._cmdAltF_121.TabIndex = 105
		Me._cmdAltF_121.UseVisualStyleBackColor = True
		'
		'_cmdAltF_120
		'
		Me._cmdAltF_120.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAltF_120.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAltF_120.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAltF_120.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAltF.SetIndex(Me._cmdAltF_120, CType(120, Short))
		Me._cmdAltF_120.Location = New System.Drawing.Point(504, 139)
		Me._cmdAltF_120.Name = "_cmdAltF_120"
		Me._cmdAltF_120.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAltF_120.Size = New System.Drawing.Size(53, 33)
		Me._cmdAltF_120.TabIndex = 104
		Me._cmdAltF_120.UseVisualStyleBackColor = True
		'
		'_cmdAltF_119
		'
		Me._cmdAltF_119.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAltF_119.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAltF_119.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAltF_119.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAltF.SetIndex(Me._cmdAltF_119, CType(119, Short))
		Me._cmdAltF_119.Location = New System.Drawing.Point(448, 139)
		Me._cmdAltF_119.Name = "_cmdAltF_119"
		Me._cmdAltF_119.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAltF_119.Size = New System.Drawing.Size(53, 33)
		Me._cmdAltF_119.TabIndex = 103
		Me._cmdAltF_119.UseVisualStyleBackColor = True
		'
		'_cmdAltF_118
		'
		Me._cmdAltF_118.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAltF_118.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAltF_118.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAltF_118.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAltF.SetIndex(Me._cmdAltF_118, CType(118, Short))
		Me._cmdAltF_118.Location = New System.Drawing.Point(392, 139)
		Me._cmdAltF_118.Name = "_cmdAltF_118"
		Me._cmdAltF_118.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAltF_118.Size = New System.Drawing.Size(53, 33)
		Me._cmdAltF_118.TabIndex = 102
		Me._cmdAltF_118.UseVisualStyleBackColor = True
		'
		'_cmdAltF_117
		'
		Me._cmdAltF_117.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAltF_117.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAltF_117.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAltF_117.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAltF.SetIndex(Me._cmdAltF_117, CType(117, Short))
		Me._cmdAltF_117.Location = New System.Drawing.Point(336, 139)
		Me._cmdAltF_117.Name = "_cmdAltF_117"
		Me._cmdAltF_117.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAltF_117.Size = New System.Drawing.Size(53, 33)
		Me._cmdAltF_117.TabIndex = 101
		Me._cmdAltF_117.UseVisualStyleBackColor = True
		'
		'_cmdAltF_116
		'
		Me._cmdAltF_116.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAltF_116.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAltF_116.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAltF_116.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAltF.SetIndex(Me._cmdAltF_116, CType(116, Short))
		Me._cmdAltF_116.Location = New System.Drawing.Point(280, 139)
		Me._cmdAltF_116.Name = "_cmdAltF_116"
		Me._cmdAltF_116.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAltF_116.Size = New System.Drawing.Size(53, 33)
		Me._cmdAltF_116.TabIndex = 100
		Me._cmdAltF_116.UseVisualStyleBackColor = True
		'
		'_cmdAltF_115
		'
		Me._cmdAltF_115.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAltF_115.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAltF_115.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAltF_115.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAltF.SetIndex(Me._cmdAltF_115, CType(115, Short))
		Me._cmdAltF_115.Location = New System.Drawing.Point(224, 139)
		Me._cmdAltF_115.Name = "_cmdAltF_115"
		Me._cmdAltF_115.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAltF_115.Size = New System.Drawing.Size(53, 33)
		Me._cmdAltF_115.TabIndex = 99
		Me._cmdAltF_115.UseVisualStyleBackColor = True
		'
		'_cmdAltF_114
		'
		Me._cmdAltF_114.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAltF_114.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAltF_114.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAltF_114.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAltF.SetIndex(Me._cmdAltF_114, CType(114, Short))
		Me._cmdAltF_114.Location = New System.Drawing.Point(168, 139)
		Me._cmdAltF_114.Name = "_cmdAltF_114"
		Me._cmdAltF_114.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAltF_114.Size = New System.Drawing.Size(53, 33)
		Me._cmdAltF_114.TabIndex = 98
		Me._cmdAltF_114.UseVisualStyleBackColor = True
		'
		'_cmdShiftF_123
		'
		Me._cmdShiftF_123.BackColor = System.Drawing.SystemColors.Control
		Me._cmdShiftF_123.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdShiftF_123.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdShiftF_123.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdShiftF.SetIndex(Me._cmdShiftF_123, CType(123, Short))
		Me._cmdShiftF_123.Location = New System.Drawing.Point(672, 67)
		Me._cmdShiftF_123.Name = "_cmdShiftF_123"
		Me._cmdShiftF_123.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdShiftF_123.Size = New System.Drawing.Size(53, 33)
		Me._cmdShiftF_123.TabIndex = 81
		Me._cmdShiftF_123.UseVisualStyleBackColor = True
		'
		'_cmdShiftF_122
		'
		Me._cmdShiftF_122.BackColor = System.Drawing.SystemColors.Control
		Me._cmdShiftF_122.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdShiftF_122.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdShiftF_122.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdShiftF.SetIndex(Me._cmdShiftF_122, CType(122, Short))
		Me._cmdShiftF_122.Location = New System.Drawing.Point(616, 67)
		Me._cmdShiftF_122.Name = "_cmdShiftF_122"
		Me._cmdShiftF_122.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdShiftF_122.Size = New System.Drawing.Size(53, 33)
		Me._cmdShiftF_122.TabIndex = 80
		Me._cmdShiftF_122.UseVisualStyleBackColor = True
		'
		'_cmdShiftF_121
		'
		Me._cmdShiftF_121.BackColor = System.Drawing.SystemColors.Control
		Me._cmdShiftF_121.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdShiftF_121.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdShiftF_121.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdShiftF.SetIndex(Me._cmdShiftF_121, CType(121, Short))
		Me._cmdShiftF_121.Location = New System.Drawing.Point(560, 67)
		Me._cmdShiftF_121.Name = "_cmdShiftF_121"
		Me._cmdShiftF_121.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdShiftF_121.Size = New System.Drawing.Size(53, 33)
		Me._cmdShiftF_121.TabIndex = 79
		Me._cmdShiftF_121.UseVisualStyleBackColor = True
		'
		'_cmdShiftF_120
		'
		Me._cmdShiftF_120.BackColor = System.Drawing.SystemColors.Control
		Me._cmdShiftF_120.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdShiftF_120.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdShiftF_120.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdShiftF.SetIndex(Me._cmdShiftF_120, CType(120, Short))
		Me._cmdShiftF_120.Location = New System.Drawing.Point(504, 67)
		Me._cmdShiftF_120.Name = "_cmdShiftF_120"
		Me._cmdShiftF_120.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdShiftF_120.Size = New System.Drawing.Size(53, 33)
		Me._cmdShiftF_120.TabIndex = 78
		Me._cmdShiftF_120.UseVisualStyleBackColor = True
		'
		'_cmdShiftF_119
		'
		Me._cmdShiftF_119.BackColor = System.Drawing.SystemColors.Control
		Me._cmdShiftF_119.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdShiftF_119.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdShiftF_119.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdShiftF.SetIndex(Me._cmdShiftF_119, CType(119, Short))
		Me._cmdShiftF_119.Location = New System.Drawing.Point(448, 67)
		Me._cmdShiftF_119.Name = "_cmdShiftF_119"
		Me._cmdShiftF_119.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdShiftF_119.Size = New System.Drawing.Size(53, 33)
		Me._cmdShiftF_119.TabIndex = 77
		Me._cmdShiftF_119.UseVisualStyleBackColor = True
		'
		'_cmdShiftF_118
		'
		Me._cmdShiftF_118.BackColor = System.Drawing.SystemColors.Control
		Me._cmdShiftF_118.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdShiftF_118.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdShiftF_118.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdShiftF.SetIndex(Me._cmdShiftF_118, CType(118, Short))
		Me._cmdShiftF_118.Location = New System.Drawing.Point(392, 67)
		Me._cmdShiftF_118.Name = "_cmdShiftF_118"
		Me._cmdShiftF_118.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdShiftF_118.Size = New System.Drawing.Size(53, 33)
		Me._cmdShiftF_118.TabIndex = 76
		Me._cmdShiftF_118.UseVisualStyleBackColor = True
		'
		'_cmdShiftF_117
		'
		Me._cmdShiftF_117.BackColor = System.Drawing.SystemColors.Control
		Me._cmdShiftF_117.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdShiftF_117.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdShiftF_117.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdShiftF.SetIndex(Me._cmdShiftF_117, CType(117, Short))
		Me._cmdShiftF_117.Location = New System.Drawing.Point(336, 67)
		Me._cmdShiftF_117.Name = "_cmdShiftF_117"
		Me._cmdShiftF_117.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdShiftF_117.Size = New System.Drawing.Size(53, 33)
		Me._cmdShiftF_117.TabIndex = 75
		Me._cmdShiftF_117.UseVisualStyleBackColor = True
		'
		'_cmdShiftF_116
		'
		Me._cmdShiftF_116.BackColor = System.Drawing.SystemColors.Control
		Me._cmdShiftF_116.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdShiftF_116.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdShiftF_116.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdShiftF.SetIndex(Me._cmdShiftF_116, CType(116, Short))
		Me._cmdShiftF_116.Location = New System.Drawing.Point(280, 67)
		Me._cmdShiftF_116.Name = "_cmdShiftF_116"
		Me._cmdShiftF_116.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdShiftF_116.Size = New System.Drawing.Size(53, 33)
		Me._cmdShiftF_116.TabIndex = 74
		Me._cmdShiftF_116.UseVisualStyleBackColor = True
		'
		'_cmdShiftF_115
		'
		Me._cmdShiftF_115.BackColor = System.Drawing.SystemColors.Control
		Me._cmdShiftF_115.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdShiftF_115.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdShiftF_115.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdShiftF.SetIndex(Me._cmdShiftF_115, CType(115, Short))
		Me._cmdShiftF_115.Location = New System.Drawing.Point(224, 67)
		Me._cmdShiftF_115.Name = "_cmdShiftF_115"
		Me._cmdShiftF_115.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdShiftF_115.Size = New System.Drawing.Size(53, 33)
		Me._cmdShiftF_115.TabIndex = 73
		Me._cmdShiftF_115.UseVisualStyleBackColor = True
		'
		'_cmdShiftF_114
		'
		Me._cmdShiftF_114.BackColor = System.Drawing.SystemColors.Control
		Me._cmdShiftF_114.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdShiftF_114.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdShiftF_114.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdShiftF.SetIndex(Me._cmdShiftF_114, CType(114, Short))
		Me._cmdShiftF_114.Location = New System.Drawing.Point(168, 67)
		Me._cmdShiftF_114.Name = "_cmdShiftF_114"
		Me._cmdShiftF_114.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdShiftF_114.Size = New System.Drawing.Size(53, 33)
		Me._cmdShiftF_114.TabIndex = 72
		Me._cmdShiftF_114.UseVisualStyleBackColor = True
		'
		'_cmdShiftF_113
		'
		Me._cmdShiftF_113.BackColor = System.Drawing.SystemColors.Control
		Me._cmdShiftF_113.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdShiftF_113.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdShiftF_113.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdShiftF.SetIndex(Me._cmdShiftF_113, CType(113, Short))
		Me._cmdShiftF_113.Location = New System.Drawing.Point(112, 67)
		Me._cmdShiftF_113.Name = "_cmdShiftF_113"
		Me._cmdShiftF_113.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdShiftF_113.Size = New System.Drawing.Size(53, 33)
		Me._cmdShiftF_113.TabIndex = 71
		Me._cmdShiftF_113.UseVisualStyleBackColor = True
		'
		'_cmdF_123
		'
		Me._cmdF_123.BackColor = System.Drawing.SystemColors.Control
		Me._cmdF_123.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdF_123.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdF_123.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdF.SetIndex(Me._cmdF_123, CType(123, Short))
		Me._cmdF_123.Location = New System.Drawing.Point(672, 31)
		Me._cmdF_123.Name = "_cmdF_123"
		Me._cmdF_123.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdF_123.Size = New System.Drawing.Size(53, 33)
		Me._cmdF_123.TabIndex = 68
		Me._cmdF_123.UseVisualStyleBackColor = True
		'
		'_cmdF_122
		'
		Me._cmdF_122.BackColor = System.Drawing.SystemColors.Control
		Me._cmdF_122.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdF_122.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdF_122.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdF.SetIndex(Me._cmdF_122, CType(122, Short))
		Me._cmdF_122.Location = New System.Drawing.Point(616, 31)
		Me._cmdF_122.Name = "_cmdF_122"
		Me._cmdF_122.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdF_122.Size = New System.Drawing.Size(53, 33)
		Me._cmdF_122.TabIndex = 66
		Me._cmdF_122.UseVisualStyleBackColor = True
		'
		'_cmdF_121
		'
		Me._cmdF_121.BackColor = System.Drawing.SystemColors.Control
		Me._cmdF_121.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdF_121.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdF_121.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdF.SetIndex(Me._cmdF_121, CType(121, Short))
		Me._cmdF_121.Location = New System.Drawing.Point(560, 31)
		Me._cmdF_121.Name = "_cmdF_121"
		Me._cmdF_121.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdF_121.Size = New System.Drawing.Size(53, 33)
		Me._cmdF_121.TabIndex = 64
		Me._cmdF_121.UseVisualStyleBackColor = True
		'
		'_cmdF_120
		'
		Me._cmdF_120.BackColor = System.Drawing.SystemColors.Control
		Me._cmdF_120.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdF_120.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdF_120.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdF.SetIndex(Me._cmdF_120, CType(120, Short))
		Me._cmdF_120.Location = New System.Drawing.Point(504, 31)
		Me._cmdF_120.Name = "_cmdF_120"
		Me._cmdF_120.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdF_120.Size = New System.Drawing.Size(53, 33)
		Me._cmdF_120.TabIndex = 62
		Me._cmdF_120.UseVisualStyleBackColor = True
		'
		'_cmdF_119
		'
		Me._cmdF_119.BackColor = System.Drawing.SystemColors.Control
		Me._cmdF_119.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdF_119.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdF_119.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdF.SetIndex(Me._cmdF_119, CType(119, Short))
		Me._cmdF_119.Location = New System.Drawing.Point(448, 31)
		Me._cmdF_119.Name = "_cmdF_119"
		Me._cmdF_119.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdF_119.Size = New System.Drawing.Size(53, 33)
		Me._cmdF_119.TabIndex = 60
		Me._cmdF_119.UseVisualStyleBackColor = True
		'
		'_cmdF_118
		'
		Me._cmdF_118.BackColor = System.Drawing.SystemColors.Control
		Me._cmdF_118.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdF_118.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdF_118.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdF.SetIndex(Me._cmdF_118, CType(118, Short))
		Me._cmdF_118.Location = New System.Drawing.Point(392, 31)
		Me._cmdF_118.Name = "_cmdF_118"
		Me._cmdF_118.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdF_118.Size = New System.Drawing.Size(53, 33)
		Me._cmdF_118.TabIndex = 58
		Me._cmdF_118.UseVisualStyleBackColor = True
		'
		'_cmdF_117
		'
		Me._cmdF_117.BackColor = System.Drawing.SystemColors.Control
		Me._cmdF_117.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdF_117.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdF_117.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdF.SetIndex(Me._cmdF_117, CType(117, Short))
		Me._cmdF_117.Location = New System.Drawing.Point(336, 31)
		Me._cmdF_117.Name = "_cmdF_117"
		Me._cmdF_117.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdF_117.Size = New System.Drawing.Size(53, 33)
		Me._cmdF_117.TabIndex = 56
		Me._cmdF_117.UseVisualStyleBackColor = True
		'
		'_cmdF_116
		'
		Me._cmdF_116.BackColor = System.Drawing.SystemColors.Control
		Me._cmdF_116.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdF_116.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdF_116.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdF.SetIndex(Me._cmdF_116, CType(116, Short))
		Me._cmdF_116.Location = New System.Drawing.Point(280, 31)
		Me._cmdF_116.Name = "_cmdF_116"
		Me._cmdF_116.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdF_116.Size = New System.Drawing.Size(53, 33)
		Me._cmdF_116.TabIndex = 54
		Me._cmdF_116.UseVisualStyleBackColor = True
		'
		'_cmdF_115
		'
		Me._cmdF_115.BackColor = System.Drawing.SystemColors.Control
		Me._cmdF_115.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdF_115.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdF_115.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdF.SetIndex(Me._cmdF_115, CType(115, Short))
		Me._cmdF_115.Location = New System.Drawing.Point(224, 31)
		Me._cmdF_115.Name = "_cmdF_115"
		Me._cmdF_115.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdF_115.Size = New System.Drawing.Size(53, 33)
		Me._cmdF_115.TabIndex = 52
		Me._cmdF_115.UseVisualStyleBackColor = True
		'
		'_cmdF_114
		'
		Me._cmdF_114.BackColor = System.Drawing.SystemColors.Control
		Me._cmdF_114.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdF_114.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdF_114.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdF.SetIndex(Me._cmdF_114, CType(114, Short))
		Me._cmdF_114.Location = New System.Drawing.Point(168, 31)
		Me._cmdF_114.Name = "_cmdF_114"
		Me._cmdF_114.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdF_114.Size = New System.Drawing.Size(53, 33)
		Me._cmdF_114.TabIndex = 50
		Me._cmdF_114.UseVisualStyleBackColor = True
		'
		'_cmdAltF_112
		'
		Me._cmdAltF_112.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAltF_112.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAltF_112.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAltF_112.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAltF.SetIndex(Me._cmdAltF_112, CType(112, Short))
		Me._cmdAltF_112.Location = New System.Drawing.Point(56, 139)
		Me._cmdAltF_112.Name = "_cmdAltF_112"
		Me._cmdAltF_112.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAltF_112.Size = New System.Drawing.Size(53, 33)
		Me._cmdAltF_112.TabIndex = 96
		Me._cmdAltF_112.UseVisualStyleBackColor = True
		'
		'_cmdCtrlF_112
		'
		Me._cmdCtrlF_112.BackColor = System.Drawing.SystemColors.Control
		Me._cmdCtrlF_112.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdCtrlF_112.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdCtrlF_112.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCtrlF.SetIndex(Me._cmdCtrlF_112, CType(112, Short))
		Me._cmdCtrlF_112.Location = New System.Drawing.Point(56, 103)
		Me._cmdCtrlF_112.Name = "_cmdCtrlF_112"
		Me._cmdCtrlF_112.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdCtrlF_112.Size = New System.Drawing.Size(53, 33)
		Me._cmdCtrlF_112.TabIndex = 83
		Me._cmdCtrlF_112.UseVisualStyleBackColor = True
		'
		'_cmdShiftF_112
		'
		Me._cmdShiftF_112.BackColor = System.Drawing.SystemColors.Control
		Me._cmdShiftF_112.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdShiftF_112.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdShiftF_112.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdShiftF.SetIndex(Me._cmdShiftF_112, CType(112, Short))
		Me._cmdShiftF_112.Location = New System.Drawing.Point(56, 67)
		Me._cmdShiftF_112.Name = "_cmdShiftF_112"
		Me._cmdShiftF_112.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdShiftF_112.Size = New System.Drawing.Size(53, 33)
		Me._cmdShiftF_112.TabIndex = 70
		Me._cmdShiftF_112.UseVisualStyleBackColor = True
		'
		'_lblTapesF_11
		'
		Me._lblTapesF_11.AutoSize = True
		Me._lblTapesF_11.BackColor = System.Drawing.SystemColors.Control
		Me._lblTapesF_11.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblTapesF_11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblTapesF_11.ForeColor = System.Drawing.Color.Blue
		Me.lblTapesF.SetIndex(Me._lblTapesF_11, CType(11, Short))
		Me._lblTapesF_11.Location = New System.Drawing.Point(682, 12)
		Me._lblTapesF_11.Name = "_lblTapesF_11"
		Me._lblTapesF_11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblTapesF_11.Size = New System.Drawing.Size(30, 16)
		Me._lblTapesF_11.TabIndex = 67
		Me._lblTapesF_11.Text = "F12"
		'
		'_lblTapesF_10
		'
		Me._lblTapesF_10.AutoSize = True
		Me._lblTapesF_10.BackColor = System.Drawing.SystemColors.Control
		Me._lblTapesF_10.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblTapesF_10.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblTapesF_10.ForeColor = System.Drawing.Color.Blue
		Me.lblTapesF.SetIndex(Me._lblTapesF_10, CType(10, Short))
		Me._lblTapesF_10.Location = New System.Drawing.Point(627, 12)
		Me._lblTapesF_10.Name = "_lblTapesF_10"
		Me._lblTapesF_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblTapesF_10.Size = New System.Drawing.Size(30, 16)
		Me._lblTapesF_10.TabIndex = 65
		Me._lblTapesF_10.Text = "F11"
		'
		'_lblTapesF_9
		'
		Me._lblTapesF_9.AutoSize = True
		Me._lblTapesF_9.BackColor = System.Drawing.SystemColors.Control
		Me._lblTapesF_9.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblTapesF_9.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblTapesF_9.ForeColor = System.Drawing.Color.Blue
		Me.lblTapesF.SetIndex(Me._lblTapesF_9, CType(9, Short))
		Me._lblTapesF_9.Location = New System.Drawing.Point(571, 12)
		Me._lblTapesF_9.Name = "_lblTapesF_9"
		Me._lblTapesF_9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblTapesF_9.Size = New System.Drawing.Size(30, 16)
		Me._lblTapesF_9.TabIndex = 63
		Me._lblTapesF_9.Text = "F10"
		'
		'_lblTapesF_8
		'
		Me._lblTapesF_8.AutoSize = True
		Me._lblTapesF_8.BackColor = System.Drawing.SystemColors.Control
		Me._lblTapesF_8.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblTapesF_8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblTapesF_8.ForeColor = System.Drawing.Color.Blue
		Me.lblTapesF.SetIndex(Me._lblTapesF_8, CType(8, Short))
		Me._lblTapesF_8.Location = New System.Drawing.Point(518, 12)
		Me._lblTapesF_8.Name = "_lblTapesF_8"
		Me._lblTapesF_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblTapesF_8.Size = New System.Drawing.Size(22, 16)
		Me._lblTapesF_8.TabIndex = 61
		Me._lblTapesF_8.Text = "F9"
		'
		'_lblTapesF_7
		'
		Me._lblTapesF_7.AutoSize = True
		Me._lblTapesF_7.BackColor = System.Drawing.SystemColors.Control
		Me._lblTapesF_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblTapesF_7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblTapesF_7.ForeColor = System.Drawing.Color.Blue
		Me.lblTapesF.SetIndex(Me._lblTapesF_7, CType(7, Short))
		Me._lblTapesF_7.Location = New System.Drawing.Point(461, 12)
		Me._lblTapesF_7.Name = "_lblTapesF_7"
		Me._lblTapesF_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblTapesF_7.Size = New System.Drawing.Size(22, 16)
		Me._lblTapesF_7.TabIndex = 59
		Me._lblTapesF_7.Text = "F8"
		'
		'_lblTapesF_6
		'
		Me._lblTapesF_6.AutoSize = True
		Me._lblTapesF_6.BackColor = System.Drawing.SystemColors.Control
		Me._lblTapesF_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblTapesF_6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblTapesF_6.ForeColor = System.Drawing.Color.Blue
		Me.lblTapesF.SetIndex(Me._lblTapesF_6, CType(6, Short))
		Me._lblTapesF_6.Location = New System.Drawing.Point(406, 12)
		Me._lblTapesF_6.Name = "_lblTapesF_6"
		Me._lblTapesF_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblTapesF_6.Size = New System.Drawing.Size(22, 16)
		Me._lblTapesF_6.TabIndex = 57
		Me._lblTapesF_6.Text = "F7"
		'
		'_lblTapesF_5
		'
		Me._lblTapesF_5.AutoSize = True
		Me._lblTapesF_5.BackColor = System.Drawing.SystemColors.Control
		Me._lblTapesF_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblTapesF_5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblTapesF_5.ForeColor = System.Drawing.Color.Blue
		Me.lblTapesF.SetIndex(Me._lblTapesF_5, CType(5, Short))
		Me._lblTapesF_5.Location = New System.Drawing.Point(350, 12)
		Me._lblTapesF_5.Name = "_lblTapesF_5"
		Me._lblTapesF_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblTapesF_5.Size = New System.Drawing.Size(22, 16)
		Me._lblTapesF_5.TabIndex = 55
		Me._lblTapesF_5.Text = "F6"
		'
		'_lblTapesF_4
		'
		Me._lblTapesF_4.AutoSize = True
		Me._lblTapesF_4.BackColor = System.Drawing.SystemColors.Control
		Me._lblTapesF_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblTapesF_4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblTapesF_4.ForeColor = System.Drawing.Color.Blue
		Me.lblTapesF.SetIndex(Me._lblTapesF_4, CType(4, Short))
		Me._lblTapesF_4.Location = New System.Drawing.Point(295, 12)
		Me._lblTapesF_4.Name = "_lblTapesF_4"
		Me._lblTapesF_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblTapesF_4.Size = New System.Drawing.Size(22, 16)
		Me._lblTapesF_4.TabIndex = 53
		Me._lblTapesF_4.Text = "F5"
		'
		'_lblTapesF_3
		'
		Me._lblTapesF_3.AutoSize = True
		Me._lblTapesF_3.BackColor = System.Drawing.SystemColors.Control
		Me._lblTapesF_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblTapesF_3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblTapesF_3.ForeColor = System.Drawing.Color.Blue
		Me.lblTapesF.SetIndex(Me._lblTapesF_3, CType(3, Short))
		Me._lblTapesF_3.Location = New System.Drawing.Point(240, 12)
		Me._lblTapesF_3.Name = "_lblTapesF_3"
		Me._lblTapesF_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblTapesF_3.Size = New System.Drawing.Size(22, 16)
		Me._lblTapesF_3.TabIndex = 51
		Me._lblTapesF_3.Text = "F4"
		'
		'_lblTapesF_2
		'
		Me._lblTapesF_2.AutoSize = True
		Me._lblTapesF_2.BackColor = System.Drawing.SystemColors.Control
		Me._lblTapesF_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblTapesF_2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblTapesF_2.ForeColor = System.Drawing.Color.Blue
		Me.lblTapesF.SetIndex(Me._lblTapesF_2, CType(2, Short))
		Me._lblTapesF_2.Location = New System.Drawing.Point(186, 12)
		Me._lblTapesF_2.Name = "_lblTapesF_2"
		Me._lblTapesF_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblTapesF_2.Size = New System.Drawing.Size(22, 16)
		Me._lblTapesF_2.TabIndex = 49
		Me._lblTapesF_2.Text = "F3"
		'
		'_lblTapesF_1
		'
		Me._lblTapesF_1.AutoSize = True
		Me._lblTapesF_1.BackColor = System.Drawing.SystemColors.Control
		Me._lblTapesF_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblTapesF_1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblTapesF_1.ForeColor = System.Drawing.Color.Blue
		Me.lblTapesF.SetIndex(Me._lblTapesF_1, CType(1, Short))
		Me._lblTapesF_1.Location = New System.Drawing.Point(129, 12)
		Me._lblTapesF_1.Name = "_lblTapesF_1"
		Me._lblTapesF_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblTapesF_1.Size = New System.Drawing.Size(22, 16)
		Me._lblTapesF_1.TabIndex = 47
		Me._lblTapesF_1.Text = "F2"
		'
		'_lblTapesF_0
		'
		Me._lblTapesF_0.AutoSize = True
		Me._lblTapesF_0.BackColor = System.Drawing.SystemColors.Control
		Me._lblTapesF_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblTapesF_0.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblTapesF_0.ForeColor = System.Drawing.Color.Blue
		Me.lblTapesF.SetIndex(Me._lblTapesF_0, CType(0, Short))
		Me._lblTapesF_0.Location = New System.Drawing.Point(74, 12)
		Me._lblTapesF_0.Name = "_lblTapesF_0"
		Me._lblTapesF_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblTapesF_0.Size = New System.Drawing.Size(22, 16)
		Me._lblTapesF_0.TabIndex = 45
		Me._lblTapesF_0.Text = "&F1"
		'
		'lblAlt
		'
		Me.lblAlt.AutoSize = True
		Me.lblAlt.BackColor = System.Drawing.SystemColors.Control
		Me.lblAlt.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblAlt.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAlt.ForeColor = System.Drawing.Color.Blue
		Me.lblAlt.Location = New System.Drawing.Point(11, 148)
		Me.lblAlt.Name = "lblAlt"
		Me.lblAlt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblAlt.Size = New System.Drawing.Size(32, 16)
		Me.lblAlt.TabIndex = 95
		Me.lblAlt.Text = "&ALT"
		'
		'lblCtrl
		'
		Me.lblCtrl.AutoSize = True
		Me.lblCtrl.BackColor = System.Drawing.SystemColors.Control
		Me.lblCtrl.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCtrl.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCtrl.ForeColor = System.Drawing.Color.Blue
		Me.lblCtrl.Location = New System.Drawing.Point(8, 112)
		Me.lblCtrl.Name = "lblCtrl"
		Me.lblCtrl.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCtrl.Size = New System.Drawing.Size(39, 16)
		Me.lblCtrl.TabIndex = 82
		Me.lblCtrl.Text = "&CTRL"
		'
		'lblShift
		'
		Me.lblShift.AutoSize = True
		Me.lblShift.BackColor = System.Drawing.SystemColors.Control
		Me.lblShift.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblShift.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblShift.ForeColor = System.Drawing.Color.Blue
		Me.lblShift.Location = New System.Drawing.Point(8, 76)
		Me.lblShift.Name = "lblShift"
		Me.lblShift.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblShift.Size = New System.Drawing.Size(43, 16)
		Me.lblShift.TabIndex = 69
		Me.lblShift.Text = "&SHIFT"
		'
		'fraCutKeyDisplay
		'
		Me.fraCutKeyDisplay.BackColor = System.Drawing.SystemColors.Control
		Me.fraCutKeyDisplay.Controls.Add(Me.optCode)
		Me.fraCutKeyDisplay.Controls.Add(Me.optLabel)
		Me.fraCutKeyDisplay.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraCutKeyDisplay.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraCutKeyDisplay.Location = New System.Drawing.Point(68, 288)
		Me.fraCutKeyDisplay.Name = "fraCutKeyDisplay"
		Me.fraCutKeyDisplay.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraCutKeyDisplay.Size = New System.Drawing.Size(244, 51)
		Me.fraCutKeyDisplay.TabIndex = 108
		Me.fraCutKeyDisplay.TabStop = False
		Me.fraCutKeyDisplay.Text = "Affichage des raccourcis clavier"
		'
		'optCode
		'
		Me.optCode.BackColor = System.Drawing.SystemColors.Control
		Me.optCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.optCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optCode.Location = New System.Drawing.Point(34, 23)
		Me.optCode.Name = "optCode"
		Me.optCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optCode.Size = New System.Drawing.Size(75, 20)
		Me.optCode.TabIndex = 109
		Me.optCode.TabStop = True
		Me.optCode.Text = "Code"
		Me.optCode.UseVisualStyleBackColor = False
		'
		'optLabel
		'
		Me.optLabel.BackColor = System.Drawing.SystemColors.Control
		Me.optLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.optLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optLabel.Location = New System.Drawing.Point(129, 23)
		Me.optLabel.Name = "optLabel"
		Me.optLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optLabel.Size = New System.Drawing.Size(69, 20)
		Me.optLabel.TabIndex = 110
		Me.optLabel.TabStop = True
		Me.optLabel.Text = "Libellé"
		Me.optLabel.UseVisualStyleBackColor = False
		'
		'_SSTabConfig_TabPage2
		'
		Me._SSTabConfig_TabPage2.Controls.Add(Me.lblListTape)
		Me._SSTabConfig_TabPage2.Controls.Add(Me.lblNewTape)
		Me._SSTabConfig_TabPage2.Controls.Add(Me.cboNewTape)
		Me._SSTabConfig_TabPage2.Controls.Add(Me.lstTapeOther)
		Me._SSTabConfig_TabPage2.Location = New System.Drawing.Point(4, 29)
		Me._SSTabConfig_TabPage2.Name = "_SSTabConfig_TabPage2"
		Me._SSTabConfig_TabPage2.Size = New System.Drawing.Size(770, 381)
		Me._SSTabConfig_TabPage2.TabIndex = 2
		Me._SSTabConfig_TabPage2.Text = "&3 - Autres raccourcis"
		'
		'lblListTape
		'
		Me.lblListTape.BackColor = System.Drawing.SystemColors.Control
		Me.lblListTape.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblListTape.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblListTape.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblListTape.Location = New System.Drawing.Point(32, 32)
		Me.lblListTape.Name = "lblListTape"
		Me.lblListTape.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblListTape.Size = New System.Drawing.Size(209, 21)
		Me.lblListTape.TabIndex = 111
		Me.lblListTape.Text = "&Modes de règlement :"
		'
		'lblNewTape
		'
		Me.lblNewTape.BackColor = System.Drawing.SystemColors.Control
		Me.lblNewTape.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNewTape.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNewTape.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNewTape.Location = New System.Drawing.Point(580, 32)
		Me.lblNewTape.Name = "lblNewTape"
		Me.lblNewTape.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNewTape.Size = New System.Drawing.Size(140, 21)
		Me.lblNewTape.TabIndex = 113
		Me.lblNewTape.Text = "&Nouvelles touches :"
		'
		'cboNewTape
		'
		Me.cboNewTape.BackColor = System.Drawing.SystemColors.Window
		Me.cboNewTape.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboNewTape.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboNewTape.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboNewTape.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboNewTape.Location = New System.Drawing.Point(580, 64)
		Me.cboNewTape.Name = "cboNewTape"
		Me.cboNewTape.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboNewTape.Size = New System.Drawing.Size(161, 24)
		Me.cboNewTape.Sorted = True
		Me.cboNewTape.TabIndex = 114
		'
		'lstTapeOther
		'
		Me.lstTapeOther.BackColor = System.Drawing.SystemColors.Window
		Me.lstTapeOther.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstTapeOther.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstTapeOther.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstTapeOther.ItemHeight = 16
		Me.lstTapeOther.Location = New System.Drawing.Point(32, 64)
		Me.lstTapeOther.Name = "lstTapeOther"
		Me.lstTapeOther.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstTapeOther.Size = New System.Drawing.Size(533, 260)
		Me.lstTapeOther.TabIndex = 112
		'
		'_SSTabConfig_TabPage3
		'
		Me._SSTabConfig_TabPage3.Controls.Add(Me.fraDisplay)
		Me._SSTabConfig_TabPage3.Controls.Add(Me.fraENTER)
		Me._SSTabConfig_TabPage3.Controls.Add(Me.fraValidity)
		Me._SSTabConfig_TabPage3.Location = New System.Drawing.Point(4, 29)
		Me._SSTabConfig_TabPage3.Name = "_SSTabConfig_TabPage3"
		Me._SSTabConfig_TabPage3.Size = New System.Drawing.Size(770, 381)
		Me._SSTabConfig_TabPage3.TabIndex = 3
		Me._SSTabConfig_TabPage3.Text = "&4 - Interface utilisateur"
		'
		'fraDisplay
		'
		Me.fraDisplay.BackColor = System.Drawing.SystemColors.Control
		Me.fraDisplay.Controls.Add(Me.chkCA)
		Me.fraDisplay.Controls.Add(Me.optLow)
		Me.fraDisplay.Controls.Add(Me.optHigh)
		Me.fraDisplay.Controls.Add(Me.chkLinkTicket)
		Me.fraDisplay.Controls.Add(Me.chkFolder)
		Me.fraDisplay.Controls.Add(Me.GMskTrans)
		Me.fraDisplay.Controls.Add(Me.lblNbTrans)
		Me.fraDisplay.Controls.Add(Me.lblPos)
		Me.fraDisplay.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraDisplay.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraDisplay.Location = New System.Drawing.Point(16, 42)
		Me.fraDisplay.Name = "fraDisplay"
		Me.fraDisplay.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraDisplay.Size = New System.Drawing.Size(408, 203)
		Me.fraDisplay.TabIndex = 115
		Me.fraDisplay.TabStop = False
		Me.fraDisplay.Text = "Affichage"
		'
		'chkCA
		'
		Me.chkCA.BackColor = System.Drawing.SystemColors.Control
		Me.chkCA.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCA.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkCA.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkCA.Location = New System.Drawing.Point(20, 119)
		Me.chkCA.Name = "chkCA"
		Me.chkCA.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCA.Size = New System.Drawing.Size(288, 17)
		Me.chkCA.TabIndex = 121
		Me.chkCA.Text = "Chiffre d'affaire"
		Me.chkCA.UseVisualStyleBackColor = False
		'
		'optLow
		'
		Me.optLow.BackColor = System.Drawing.SystemColors.Control
		Me.optLow.Cursor = System.Windows.Forms.Cursors.Default
		Me.optLow.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optLow.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optLow.Location = New System.Drawing.Point(336, 41)
		Me.optLow.Name = "optLow"
		Me.optLow.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optLow.Size = New System.Drawing.Size(65, 17)
		Me.optLow.TabIndex = 118
		Me.optLow.TabStop = True
		Me.optLow.Text = "en bas"
		Me.optLow.UseVisualStyleBackColor = False
		'
		'optHigh
		'
		Me.optHigh.BackColor = System.Drawing.SystemColors.Control
		Me.optHigh.Cursor = System.Windows.Forms.Cursors.Default
		Me.optHigh.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optHigh.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optHigh.Location = New System.Drawing.Point(240, 41)
		Me.optHigh.Name = "optHigh"
		Me.optHigh.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optHigh.Size = New System.Drawing.Size(81, 17)
		Me.optHigh.TabIndex = 117
		Me.optHigh.TabStop = True
		Me.optHigh.Text = "en haut"
		Me.optHigh.UseVisualStyleBackColor = False
		'
		'chkLinkTicket
		'
		Me.chkLinkTicket.BackColor = System.Drawing.SystemColors.Control
		Me.chkLinkTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkLinkTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkLinkTicket.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkLinkTicket.Location = New System.Drawing.Point(20, 141)
		Me.chkLinkTicket.Name = "chkLinkTicket"
		Me.chkLinkTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkLinkTicket.Size = New System.Drawing.Size(289, 21)
		Me.chkLinkTicket.TabIndex = 122
		Me.chkLinkTicket.Text = "Titres liés dans la grille"
		Me.chkLinkTicket.UseVisualStyleBackColor = False
		'
		'chkFolder
		'
		Me.chkFolder.BackColor = System.Drawing.SystemColors.Control
		Me.chkFolder.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkFolder.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkFolder.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkFolder.Location = New System.Drawing.Point(20, 165)
		Me.chkFolder.Name = "chkFolder"
		Me.chkFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkFolder.Size = New System.Drawing.Size(293, 21)
		Me.chkFolder.TabIndex = 123
		Me.chkFolder.Text = "Numéro de dossier "
		Me.chkFolder.UseVisualStyleBackColor = False
		'
		'GMskTrans
		'
		Me.GMskTrans.BackColor = System.Drawing.SystemColors.Window
		Me.GMskTrans.BorderStyle = 1
		Me.GMskTrans.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GMskTrans.FontBold = False
        Me.GMskTrans.FontSize = CType(10, Short)
		Me.GMskTrans.GEnabled = True
		Me.GMskTrans.Location = New System.Drawing.Point(187, 74)
		Me.GMskTrans.Mask = "####"
        Me.GMskTrans.MaxLength = CType(0, Short)
		Me.GMskTrans.Name = "GMskTrans"
		Me.GMskTrans.PasswordChar = ""
		Me.GMskTrans.PromptInclude = False
		Me.GMskTrans.Size = New System.Drawing.Size(61, 23)
		Me.GMskTrans.TabIndex = 120
		Me.GMskTrans.UpperLower = True
		'
		'lblNbTrans
		'
		Me.lblNbTrans.AutoSize = True
		Me.lblNbTrans.BackColor = System.Drawing.SystemColors.Control
		Me.lblNbTrans.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNbTrans.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNbTrans.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNbTrans.Location = New System.Drawing.Point(20, 77)
		Me.lblNbTrans.Name = "lblNbTrans"
		Me.lblNbTrans.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNbTrans.Size = New System.Drawing.Size(153, 16)
		Me.lblNbTrans.TabIndex = 119
		Me.lblNbTrans.Text = "Nombre de transactions :"
		'
		'lblPos
		'
		Me.lblPos.BackColor = System.Drawing.SystemColors.Control
		Me.lblPos.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPos.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPos.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPos.Location = New System.Drawing.Point(20, 41)
		Me.lblPos.Name = "lblPos"
		Me.lblPos.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPos.Size = New System.Drawing.Size(209, 17)
		Me.lblPos.TabIndex = 116
		Me.lblPos.Text = "Position de la dernière opération :"
		'
		'fraENTER
		'
		Me.fraENTER.BackColor = System.Drawing.SystemColors.Control
		Me.fraENTER.Controls.Add(Me.chkChoiceSupport)
		Me.fraENTER.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraENTER.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraENTER.Location = New System.Drawing.Point(432, 42)
		Me.fraENTER.Name = "fraENTER"
		Me.fraENTER.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraENTER.Size = New System.Drawing.Size(333, 99)
		Me.fraENTER.TabIndex = 124
		Me.fraENTER.TabStop = False
		'
		'chkChoiceSupport
		'
		Me.chkChoiceSupport.BackColor = System.Drawing.SystemColors.Control
		Me.chkChoiceSupport.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkChoiceSupport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkChoiceSupport.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkChoiceSupport.Location = New System.Drawing.Point(14, 19)
		Me.chkChoiceSupport.Name = "chkChoiceSupport"
		Me.chkChoiceSupport.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkChoiceSupport.Size = New System.Drawing.Size(304, 24)
		Me.chkChoiceSupport.TabIndex = 125
		Me.chkChoiceSupport.Text = "Choix des supports d'impression systématique"
		Me.chkChoiceSupport.UseVisualStyleBackColor = False
		'
		'fraValidity
		'
		Me.fraValidity.BackColor = System.Drawing.SystemColors.Control
		Me.fraValidity.Controls.Add(Me.GMskTicketQuantity)
		Me.fraValidity.Controls.Add(Me.lblTicketQuantity)
		Me.fraValidity.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraValidity.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraValidity.Location = New System.Drawing.Point(430, 147)
		Me.fraValidity.Name = "fraValidity"
		Me.fraValidity.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraValidity.Size = New System.Drawing.Size(333, 98)
		Me.fraValidity.TabIndex = 14
		Me.fraValidity.TabStop = False
		Me.fraValidity.Text = "Quantité de titres"
		'
		'GMskTicketQuantity
		'
		Me.GMskTicketQuantity.BackColor = System.Drawing.SystemColors.Window
		Me.GMskTicketQuantity.BorderStyle = 1
		Me.GMskTicketQuantity.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GMskTicketQuantity.FontBold = False
        Me.GMskTicketQuantity.FontSize = CType(10, Short)
		Me.GMskTicketQuantity.GEnabled = True
		Me.GMskTicketQuantity.Location = New System.Drawing.Point(133, 17)
		Me.GMskTicketQuantity.Mask = "###"
        Me.GMskTicketQuantity.MaxLength = CType(0, Short)
		Me.GMskTicketQuantity.Name = "GMskTicketQuantity"
		Me.GMskTicketQuantity.PasswordChar = ""
		Me.GMskTicketQuantity.PromptInclude = False
		Me.GMskTicketQuantity.Size = New System.Drawing.Size(49, 23)
		Me.GMskTicketQuantity.TabIndex = 16
		Me.GMskTicketQuantity.UpperLower = True
		'
		'lblTicketQuantity
		'
		Me.lblTicketQuantity.AutoSize = True
		Me.lblTicketQuantity.BackColor = System.Drawing.SystemColors.Control
		Me.lblTicketQuantity.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTicketQuantity.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTicketQuantity.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTicketQuantity.Location = New System.Drawing.Point(6, 21)
		Me.lblTicketQuantity.Name = "lblTicketQuantity"
		Me.lblTicketQuantity.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTicketQuantity.Size = New System.Drawing.Size(121, 16)
		Me.lblTicketQuantity.TabIndex = 15
		Me.lblTicketQuantity.Text = "Seuil de validation :"
		'
		'cmdDelete
		'
		Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDelete.Location = New System.Drawing.Point(598, 430)
		Me.cmdDelete.Name = "cmdDelete"
		Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDelete.Size = New System.Drawing.Size(190, 27)
		Me.cmdDelete.TabIndex = 128
		Me.cmdDelete.Text = "Annuler la config utilisateur"
		Me.cmdDelete.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(512, 430)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 127
		Me.cmdCancel.Text = "&Annuler"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdSave
		'
		Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSave.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSave.Location = New System.Drawing.Point(426, 430)
		Me.cmdSave.Name = "cmdSave"
		Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSave.Size = New System.Drawing.Size(80, 27)
		Me.cmdSave.TabIndex = 126
		Me.cmdSave.Text = "&Enregistrer"
		Me.cmdSave.UseVisualStyleBackColor = True
		'
		'frmConfig
		'
		Me.AcceptButton = Me.cmdSave
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(798, 469)
		Me.Controls.Add(Me.SSTabConfig)
		Me.Controls.Add(Me.cmdDelete)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdSave)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmConfig"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Panneau de configuration"
		Me.SSTabConfig.ResumeLayout(False)
		Me._SSTabConfig_TabPage0.ResumeLayout(False)
		Me.fraRepayment.ResumeLayout(False)
		Me.fraPrint.ResumeLayout(False)
		Me.fraInvoicing.ResumeLayout(False)
		Me.fraInvoicing.PerformLayout()
		CType(Me.GMskInvoicingCopies, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraCancel.ResumeLayout(False)
		Me.fraCancel.PerformLayout()
		CType(Me.mskTime, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraTransChange.ResumeLayout(False)
		Me.fraTomorrow.ResumeLayout(False)
		Me.fraTomorrow.PerformLayout()
		CType(Me.mskHour, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraDefault.ResumeLayout(False)
		Me.fraDefault.PerformLayout()
		CType(Me.GCboDefaultContractCustomer, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GcboDefaultUnit, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GcboDefaultPriceGroup, System.ComponentModel.ISupportInitialize).EndInit()
		Me._SSTabConfig_TabPage1.ResumeLayout(False)
		CType(Me.GcboCompany, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraKeyboard.ResumeLayout(False)
		Me.fraKeyboard.PerformLayout()
		Me.fraCutKeyDisplay.ResumeLayout(False)
		Me._SSTabConfig_TabPage2.ResumeLayout(False)
		Me._SSTabConfig_TabPage3.ResumeLayout(False)
		Me.fraDisplay.ResumeLayout(False)
		Me.fraDisplay.PerformLayout()
		CType(Me.GMskTrans, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraENTER.ResumeLayout(False)
		Me.fraValidity.ResumeLayout(False)
		Me.fraValidity.PerformLayout()
		CType(Me.GMskTicketQuantity, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdAltF, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdCtrlF, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdF, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdShiftF, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lblTapesF, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
