Partial Class frmSDReload
#Region "Code généré par le Concepteur Windows Form "
	Public Sub New()
		MyBase.New()
		'Cet appel est requis par le Concepteur Windows Form.
		InitializeComponent()
		'Ajoutez le code d'initialisation après l'appel InitializeComponent
	End Sub
	'La procédure substituée Dispose du formulaire pour nettoyer la liste des composants.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Requise par le Concepteur Windows Form
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents lblExpirationDate As System.Windows.Forms.Label
	Public WithEvents lblPermissionType As System.Windows.Forms.Label
	Public WithEvents lblUnits As System.Windows.Forms.Label
	Public WithEvents lblTicketPriceValue As System.Windows.Forms.Label
	Public WithEvents lblStartValidityDate As System.Windows.Forms.Label
	Public WithEvents lblTicketPrice As System.Windows.Forms.Label
	Public WithEvents lblTicket As System.Windows.Forms.Label
	Public WithEvents fraReload As System.Windows.Forms.GroupBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents mskUnitsValue As GXNumeric.GNumeric
	Public WithEvents lblStatus As System.Windows.Forms.Label
	Friend WithEvents mskStartValidityDate As GXMask.GMask
	Public WithEvents lblReadedTicketCode As System.Windows.Forms.Label
	Public WithEvents lblReadedTicket As System.Windows.Forms.Label
	Public WithEvents picFrame As System.Windows.Forms.PictureBox
	Public WithEvents lblLockVoucher As System.Windows.Forms.Label
	Friend WithEvents cmdChangeB2C As System.Windows.Forms.Button
	Public WithEvents lblPriceGroup As System.Windows.Forms.Label
	Public WithEvents lblLockPriceGroup As System.Windows.Forms.Label
	Public WithEvents txtVoucher As System.Windows.Forms.TextBox
	Public WithEvents lblVoucher As System.Windows.Forms.Label
	Public WithEvents lblB2B As System.Windows.Forms.Label
	Public WithEvents lblLockB2B As System.Windows.Forms.Label
	Public WithEvents lblB2C As System.Windows.Forms.Label
	Public WithEvents lblLockB2C As System.Windows.Forms.Label
	Public WithEvents GComboB2B As GXCombo.GCombo
	Public WithEvents GComboPriceGroup As GXCombo.GCombo
	Friend WithEvents GComboTicket As GXComboBox.GComboBox

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSDReload))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.fraReload = New System.Windows.Forms.GroupBox()
		Me.lblLockVoucher = New System.Windows.Forms.Label()
		Me.cmdChangeB2C = New System.Windows.Forms.Button()
		Me.lblPriceGroup = New System.Windows.Forms.Label()
		Me.lblLockPriceGroup = New System.Windows.Forms.Label()
		Me.txtVoucher = New System.Windows.Forms.TextBox()
		Me.lblVoucher = New System.Windows.Forms.Label()
		Me.lblB2B = New System.Windows.Forms.Label()
		Me.lblLockB2B = New System.Windows.Forms.Label()
		Me.lblB2C = New System.Windows.Forms.Label()
		Me.lblLockB2C = New System.Windows.Forms.Label()
		Me.GComboB2B = New GXCombo.GCombo()
		Me.GComboPriceGroup = New GXCombo.GCombo()
		Me.GComboTicket = New GXComboBox.GComboBox()
		Me.mskStartValidityDate = New GXMask.GMask()
		Me.lblExpirationDate = New System.Windows.Forms.Label()
		Me.lblTicketPriceValue = New System.Windows.Forms.Label()
		Me.lblStartValidityDate = New System.Windows.Forms.Label()
		Me.lblTicket = New System.Windows.Forms.Label()
		Me.lblUnits = New System.Windows.Forms.Label()
		Me.lblPermissionType = New System.Windows.Forms.Label()
		Me.lblTicketPrice = New System.Windows.Forms.Label()
		Me.mskUnitsValue = New GXNumeric.GNumeric()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.lblStatus = New System.Windows.Forms.Label()
		Me.lblReadedTicketCode = New System.Windows.Forms.Label()
		Me.lblReadedTicket = New System.Windows.Forms.Label()
		Me.picFrame = New System.Windows.Forms.PictureBox()
		Me.fraReload.SuspendLayout()
		CType(Me.GComboB2B, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GComboPriceGroup, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GComboTicket, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskStartValidityDate, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskUnitsValue, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picFrame, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'fraReload
		'
		Me.fraReload.BackColor = System.Drawing.SystemColors.Control
		Me.fraReload.Controls.Add(Me.lblLockVoucher)
		Me.fraReload.Controls.Add(Me.cmdChangeB2C)
		Me.fraReload.Controls.Add(Me.lblPriceGroup)
		Me.fraReload.Controls.Add(Me.lblLockPriceGroup)
		Me.fraReload.Controls.Add(Me.txtVoucher)
		Me.fraReload.Controls.Add(Me.lblVoucher)
		Me.fraReload.Controls.Add(Me.lblB2B)
		Me.fraReload.Controls.Add(Me.lblLockB2B)
		Me.fraReload.Controls.Add(Me.lblB2C)
		Me.fraReload.Controls.Add(Me.lblLockB2C)
		Me.fraReload.Controls.Add(Me.GComboB2B)
		Me.fraReload.Controls.Add(Me.GComboPriceGroup)
		Me.fraReload.Controls.Add(Me.GComboTicket)
		Me.fraReload.Controls.Add(Me.mskStartValidityDate)
		Me.fraReload.Controls.Add(Me.lblExpirationDate)
		Me.fraReload.Controls.Add(Me.lblTicketPriceValue)
		Me.fraReload.Controls.Add(Me.lblStartValidityDate)
		Me.fraReload.Controls.Add(Me.lblTicket)
		Me.fraReload.Controls.Add(Me.lblUnits)
		Me.fraReload.Controls.Add(Me.lblPermissionType)
		Me.fraReload.Controls.Add(Me.lblTicketPrice)
		Me.fraReload.Controls.Add(Me.mskUnitsValue)
		Me.fraReload.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraReload.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraReload.Location = New System.Drawing.Point(8, 50)
		Me.fraReload.Name = "fraReload"
		Me.fraReload.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraReload.Size = New System.Drawing.Size(584, 316)
		Me.fraReload.TabIndex = 2
		Me.fraReload.TabStop = False
		Me.fraReload.Text = "fraReload"
		'
		'lblLockVoucher
		'
		Me.lblLockVoucher.BackColor = System.Drawing.SystemColors.Control
		Me.lblLockVoucher.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLockVoucher.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLockVoucher.ForeColor = System.Drawing.Color.Purple
		Me.lblLockVoucher.Location = New System.Drawing.Point(168, 115)
		Me.lblLockVoucher.Name = "lblLockVoucher"
		Me.lblLockVoucher.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLockVoucher.Size = New System.Drawing.Size(147, 18)
		Me.lblLockVoucher.TabIndex = 6
		Me.lblLockVoucher.Text = "lblLockVoucher"
		'
		'cmdChangeB2C
		'
		Me.cmdChangeB2C.Image = CType(resources.GetObject("cmdChangeB2C.Image"), System.Drawing.Image)
		Me.cmdChangeB2C.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.cmdChangeB2C.Location = New System.Drawing.Point(525, 18)
		Me.cmdChangeB2C.Name = "cmdChangeB2C"
		Me.cmdChangeB2C.Size = New System.Drawing.Size(55, 55)
		Me.cmdChangeB2C.TabIndex = 19
		Me.cmdChangeB2C.Text = "B2C"
		Me.cmdChangeB2C.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdChangeB2C.UseVisualStyleBackColor = True
		'
		'lblPriceGroup
		'
		Me.lblPriceGroup.BackColor = System.Drawing.SystemColors.Control
		Me.lblPriceGroup.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPriceGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPriceGroup.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPriceGroup.Location = New System.Drawing.Point(11, 153)
		Me.lblPriceGroup.Name = "lblPriceGroup"
		Me.lblPriceGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPriceGroup.Size = New System.Drawing.Size(121, 17)
		Me.lblPriceGroup.TabIndex = 8
		Me.lblPriceGroup.Text = "lblPriceGroup :"
		'
		'lblLockPriceGroup
		'
		Me.lblLockPriceGroup.BackColor = System.Drawing.SystemColors.Control
		Me.lblLockPriceGroup.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLockPriceGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLockPriceGroup.ForeColor = System.Drawing.Color.Purple
		Me.lblLockPriceGroup.Location = New System.Drawing.Point(168, 152)
		Me.lblLockPriceGroup.Name = "lblLockPriceGroup"
		Me.lblLockPriceGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLockPriceGroup.Size = New System.Drawing.Size(363, 18)
		Me.lblLockPriceGroup.TabIndex = 9
		Me.lblLockPriceGroup.Text = "lblLockPriceGroup"
		'
		'txtVoucher
		'
		Me.txtVoucher.AcceptsReturn = True
		Me.txtVoucher.BackColor = System.Drawing.SystemColors.Window
		Me.txtVoucher.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtVoucher.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtVoucher.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtVoucher.Location = New System.Drawing.Point(168, 113)
		Me.txtVoucher.MaxLength = 32
		Me.txtVoucher.Name = "txtVoucher"
		Me.txtVoucher.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtVoucher.Size = New System.Drawing.Size(168, 23)
		Me.txtVoucher.TabIndex = 7
		'
		'lblVoucher
		'
		Me.lblVoucher.AutoSize = True
		Me.lblVoucher.BackColor = System.Drawing.Color.Transparent
		Me.lblVoucher.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVoucher.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblVoucher.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblVoucher.Location = New System.Drawing.Point(11, 116)
		Me.lblVoucher.Name = "lblVoucher"
		Me.lblVoucher.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVoucher.Size = New System.Drawing.Size(94, 16)
		Me.lblVoucher.TabIndex = 5
		Me.lblVoucher.Text = "N° commande:"
		'
		'lblB2B
		'
		Me.lblB2B.BackColor = System.Drawing.SystemColors.Control
		Me.lblB2B.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblB2B.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblB2B.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblB2B.Location = New System.Drawing.Point(11, 85)
		Me.lblB2B.Name = "lblB2B"
		Me.lblB2B.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblB2B.Size = New System.Drawing.Size(121, 17)
		Me.lblB2B.TabIndex = 2
		Me.lblB2B.Text = "lblB2B :"
		'
		'lblLockB2B
		'
		Me.lblLockB2B.BackColor = System.Drawing.SystemColors.Control
		Me.lblLockB2B.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLockB2B.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLockB2B.ForeColor = System.Drawing.Color.Purple
		Me.lblLockB2B.Location = New System.Drawing.Point(168, 84)
		Me.lblLockB2B.Name = "lblLockB2B"
		Me.lblLockB2B.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLockB2B.Size = New System.Drawing.Size(363, 18)
		Me.lblLockB2B.TabIndex = 3
		Me.lblLockB2B.Text = "lblLockB2B"
		'
		'lblB2C
		'
		Me.lblB2C.BackColor = System.Drawing.SystemColors.Control
		Me.lblB2C.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblB2C.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblB2C.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblB2C.Location = New System.Drawing.Point(11, 50)
		Me.lblB2C.Name = "lblB2C"
		Me.lblB2C.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblB2C.Size = New System.Drawing.Size(81, 17)
		Me.lblB2C.TabIndex = 0
		Me.lblB2C.Text = "lblB2C :"
		'
		'lblLockB2C
		'
		Me.lblLockB2C.BackColor = System.Drawing.SystemColors.Control
		Me.lblLockB2C.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLockB2C.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLockB2C.ForeColor = System.Drawing.Color.Purple
		Me.lblLockB2C.Location = New System.Drawing.Point(168, 49)
		Me.lblLockB2C.Name = "lblLockB2C"
		Me.lblLockB2C.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLockB2C.Size = New System.Drawing.Size(320, 18)
		Me.lblLockB2C.TabIndex = 1
		Me.lblLockB2C.Text = "lblLockB2C"
		'
		'GComboB2B
		'
		Me.GComboB2B.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.GComboB2B.BoundColumn = Nothing
		Me.GComboB2B.BoundText = ""
		Me.GComboB2B.DSN = Nothing
		Me.GComboB2B.FontSize = CType(10, Short)
		Me.GComboB2B.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.GComboB2B.GEnabled = True
		Me.GComboB2B.ListField = Nothing
		Me.GComboB2B.Location = New System.Drawing.Point(168, 81)
		Me.GComboB2B.Mask = Nothing
		Me.GComboB2B.MaxLength = CType(5, Short)
		Me.GComboB2B.Name = "GComboB2B"
		Me.GComboB2B.SelectedIndex = -1
		Me.GComboB2B.Size = New System.Drawing.Size(412, 25)
		Me.GComboB2B.SQL = Nothing
		Me.GComboB2B.TabIndex = 4
		Me.GComboB2B.Tabul = False
		Me.GComboB2B.TextProportion = 0.2R
		Me.GComboB2B.UpperLower = False
		Me.GComboB2B.VisibleText = True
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
		Me.GComboPriceGroup.Location = New System.Drawing.Point(168, 149)
		Me.GComboPriceGroup.Mask = Nothing
		Me.GComboPriceGroup.MaxLength = CType(5, Short)
		Me.GComboPriceGroup.Name = "GComboPriceGroup"
		Me.GComboPriceGroup.SelectedIndex = -1
		Me.GComboPriceGroup.Size = New System.Drawing.Size(412, 25)
		Me.GComboPriceGroup.SQL = Nothing
		Me.GComboPriceGroup.TabIndex = 10
		Me.GComboPriceGroup.Tabul = False
		Me.GComboPriceGroup.TextProportion = 0.2R
		Me.GComboPriceGroup.UpperLower = False
		Me.GComboPriceGroup.VisibleText = True
		'
		'GComboTicket
		'
		Me.GComboTicket.BackColor = System.Drawing.SystemColors.Window
		Me.GComboTicket.FontSize = CType(10, Short)
		Me.GComboTicket.GEnabled = True
		Me.GComboTicket.Location = New System.Drawing.Point(168, 185)
		Me.GComboTicket.Mask = "AAA99"
		Me.GComboTicket.MaxLength = CType(0, Short)
		Me.GComboTicket.Name = "GComboTicket"
		Me.GComboTicket.SelectedIndex = -1
		Me.GComboTicket.SelectedItem = Nothing
		Me.GComboTicket.Size = New System.Drawing.Size(409, 24)
		Me.GComboTicket.TabIndex = 12
		Me.GComboTicket.Tabul = True
		Me.GComboTicket.TextProportion = 0.16R
		Me.GComboTicket.UpperLower = False
		Me.GComboTicket.VisibleText = True
		'
		'mskStartValidityDate
		'
		Me.mskStartValidityDate.BackColor = System.Drawing.SystemColors.Window
		Me.mskStartValidityDate.BorderStyle = CType(1, Short)
		Me.mskStartValidityDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskStartValidityDate.FontBold = False
		Me.mskStartValidityDate.FontSize = CType(10, Short)
		Me.mskStartValidityDate.GEnabled = True
		Me.mskStartValidityDate.Location = New System.Drawing.Point(168, 254)
		Me.mskStartValidityDate.Mask = "##/##/####"
		Me.mskStartValidityDate.MaxLength = CType(0, Short)
		Me.mskStartValidityDate.Name = "mskStartValidityDate"
		Me.mskStartValidityDate.PasswordChar = Nothing
		Me.mskStartValidityDate.PromptInclude = True
		Me.mskStartValidityDate.Size = New System.Drawing.Size(97, 23)
		Me.mskStartValidityDate.TabIndex = 17
		Me.mskStartValidityDate.UpperLower = True
		'
		'lblExpirationDate
		'
		Me.lblExpirationDate.BackColor = System.Drawing.Color.Transparent
		Me.lblExpirationDate.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblExpirationDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblExpirationDate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblExpirationDate.Location = New System.Drawing.Point(281, 257)
		Me.lblExpirationDate.Name = "lblExpirationDate"
		Me.lblExpirationDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblExpirationDate.Size = New System.Drawing.Size(113, 17)
		Me.lblExpirationDate.TabIndex = 18
		Me.lblExpirationDate.Text = "lblExpirationDate"
		'
		'lblTicketPriceValue
		'
		Me.lblTicketPriceValue.BackColor = System.Drawing.SystemColors.Control
		Me.lblTicketPriceValue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTicketPriceValue.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTicketPriceValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblTicketPriceValue.Location = New System.Drawing.Point(168, 286)
		Me.lblTicketPriceValue.Name = "lblTicketPriceValue"
		Me.lblTicketPriceValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTicketPriceValue.Size = New System.Drawing.Size(103, 17)
		Me.lblTicketPriceValue.TabIndex = 20
		Me.lblTicketPriceValue.Text = "lblTicketPriceValue"
		'
		'lblStartValidityDate
		'
		Me.lblStartValidityDate.BackColor = System.Drawing.SystemColors.Control
		Me.lblStartValidityDate.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStartValidityDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStartValidityDate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblStartValidityDate.Location = New System.Drawing.Point(11, 256)
		Me.lblStartValidityDate.Name = "lblStartValidityDate"
		Me.lblStartValidityDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStartValidityDate.Size = New System.Drawing.Size(130, 17)
		Me.lblStartValidityDate.TabIndex = 16
		Me.lblStartValidityDate.Text = "lblStartValidityDate :"
		'
		'lblTicket
		'
		Me.lblTicket.AutoSize = True
		Me.lblTicket.BackColor = System.Drawing.SystemColors.Control
		Me.lblTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTicket.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTicket.Location = New System.Drawing.Point(11, 193)
		Me.lblTicket.Name = "lblTicket"
		Me.lblTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTicket.Size = New System.Drawing.Size(64, 16)
		Me.lblTicket.TabIndex = 11
		Me.lblTicket.Text = "lblTicket :"
		'
		'lblUnits
		'
		Me.lblUnits.BackColor = System.Drawing.SystemColors.Control
		Me.lblUnits.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUnits.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUnits.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUnits.Location = New System.Drawing.Point(11, 224)
		Me.lblUnits.Name = "lblUnits"
		Me.lblUnits.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUnits.Size = New System.Drawing.Size(90, 17)
		Me.lblUnits.TabIndex = 13
		Me.lblUnits.Text = "lblUnits :"
		'
		'lblPermissionType
		'
		Me.lblPermissionType.BackColor = System.Drawing.SystemColors.Control
		Me.lblPermissionType.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPermissionType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPermissionType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPermissionType.Location = New System.Drawing.Point(252, 225)
		Me.lblPermissionType.Name = "lblPermissionType"
		Me.lblPermissionType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPermissionType.Size = New System.Drawing.Size(121, 17)
		Me.lblPermissionType.TabIndex = 15
		Me.lblPermissionType.Text = "lblPermissionType :"
		'
		'lblTicketPrice
		'
		Me.lblTicketPrice.BackColor = System.Drawing.SystemColors.Control
		Me.lblTicketPrice.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTicketPrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTicketPrice.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTicketPrice.Location = New System.Drawing.Point(11, 286)
		Me.lblTicketPrice.Name = "lblTicketPrice"
		Me.lblTicketPrice.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTicketPrice.Size = New System.Drawing.Size(73, 17)
		Me.lblTicketPrice.TabIndex = 19
		Me.lblTicketPrice.Text = "lblTicketPrice :"
		'
		'mskUnitsValue
		'
		Me.mskUnitsValue.BackColor = System.Drawing.SystemColors.Window
		Me.mskUnitsValue.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskUnitsValue.FontSize = CType(10, Short)
		Me.mskUnitsValue.GAllowEmpty = False
		Me.mskUnitsValue.GEnabled = True
		Me.mskUnitsValue.Location = New System.Drawing.Point(168, 221)
		Me.mskUnitsValue.Name = "mskUnitsValue"
		Me.mskUnitsValue.Negative = False
		Me.mskUnitsValue.Size = New System.Drawing.Size(72, 23)
		Me.mskUnitsValue.TabIndex = 14
		Me.mskUnitsValue.ViewFormat = ""
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(499, 382)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(93, 27)
		Me.cmdCancel.TabIndex = 4
		Me.cmdCancel.Text = "&Abandonner"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(400, 382)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(93, 27)
		Me.cmdOK.TabIndex = 3
		Me.cmdOK.Text = "&OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'lblStatus
		'
		Me.lblStatus.BackColor = System.Drawing.SystemColors.Control
		Me.lblStatus.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.lblStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStatus.ForeColor = System.Drawing.Color.Red
		Me.lblStatus.Location = New System.Drawing.Point(0, 412)
		Me.lblStatus.Name = "lblStatus"
		Me.lblStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStatus.Size = New System.Drawing.Size(599, 16)
		Me.lblStatus.TabIndex = 5
		Me.lblStatus.Text = "lblStatus"
		Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblReadedTicketCode
		'
		Me.lblReadedTicketCode.BackColor = System.Drawing.SystemColors.Control
		Me.lblReadedTicketCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblReadedTicketCode.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblReadedTicketCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblReadedTicketCode.Location = New System.Drawing.Point(176, 19)
		Me.lblReadedTicketCode.Name = "lblReadedTicketCode"
		Me.lblReadedTicketCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblReadedTicketCode.Size = New System.Drawing.Size(363, 18)
		Me.lblReadedTicketCode.TabIndex = 1
		Me.lblReadedTicketCode.Text = "lblReadedTicketCode"
		'
		'lblReadedTicket
		'
		Me.lblReadedTicket.AutoSize = True
		Me.lblReadedTicket.BackColor = System.Drawing.SystemColors.Control
		Me.lblReadedTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblReadedTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblReadedTicket.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblReadedTicket.Location = New System.Drawing.Point(16, 19)
		Me.lblReadedTicket.Name = "lblReadedTicket"
		Me.lblReadedTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblReadedTicket.Size = New System.Drawing.Size(107, 16)
		Me.lblReadedTicket.TabIndex = 0
		Me.lblReadedTicket.Text = "lblReadedTicket :"
		'
		'picFrame
		'
		Me.picFrame.BackColor = System.Drawing.SystemColors.Control
		Me.picFrame.Cursor = System.Windows.Forms.Cursors.Default
		Me.picFrame.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picFrame.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picFrame.Image = CType(resources.GetObject("picFrame.Image"), System.Drawing.Image)
		Me.picFrame.Location = New System.Drawing.Point(560, 11)
		Me.picFrame.Name = "picFrame"
		Me.picFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picFrame.Size = New System.Drawing.Size(32, 32)
		Me.picFrame.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picFrame.TabIndex = 15
		Me.picFrame.TabStop = False
		'
		'frmSDReload
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(599, 428)
		Me.Controls.Add(Me.picFrame)
		Me.Controls.Add(Me.lblReadedTicketCode)
		Me.Controls.Add(Me.lblReadedTicket)
		Me.Controls.Add(Me.lblStatus)
		Me.Controls.Add(Me.fraReload)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ForeColor = System.Drawing.Color.Black
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmSDReload"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "frmSDReload"
		Me.fraReload.ResumeLayout(False)
		Me.fraReload.PerformLayout()
		CType(Me.GComboB2B, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GComboPriceGroup, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GComboTicket, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskStartValidityDate, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskUnitsValue, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picFrame, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
