Partial Class frmSDRefund
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents picFrame As System.Windows.Forms.PictureBox
    Public WithEvents lblPermUnit As System.Windows.Forms.Label
    Public WithEvents lblRemain As System.Windows.Forms.Label
    Public WithEvents lblPermTicketValue As System.Windows.Forms.Label
    Public WithEvents lblPermTicket As System.Windows.Forms.Label
	Public WithEvents fraPermTicket As System.Windows.Forms.GroupBox
    Public WithEvents lblRefundTicket As System.Windows.Forms.Label
    Public WithEvents lblRefundTicketValue As System.Windows.Forms.Label
    Public WithEvents lblTotalPriceValue As System.Windows.Forms.Label
    Public WithEvents lblTotalPrice As System.Windows.Forms.Label
    Public WithEvents lblUnitPrice As System.Windows.Forms.Label
    Public WithEvents lblUnitPriceValue As System.Windows.Forms.Label
	Public WithEvents fraRefundTicket As System.Windows.Forms.GroupBox
	Public WithEvents fraData As System.Windows.Forms.Panel
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents lblStatus As System.Windows.Forms.Label
    Public WithEvents lblNbUnit As System.Windows.Forms.Label
    Public WithEvents lblNbUnitValue As System.Windows.Forms.Label
    Friend WithEvents GnumNbUnit As GXNumeric.GNumeric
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
    Friend WithEvents updNbUnit As System.Windows.Forms.VScrollBar
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSDRefund))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraData = New System.Windows.Forms.Panel
        Me.fraPermTicket = New System.Windows.Forms.GroupBox
        Me.picFrame = New System.Windows.Forms.PictureBox
        Me.lblPermUnit = New System.Windows.Forms.Label
        Me.lblRemain = New System.Windows.Forms.Label
        Me.lblPermTicketValue = New System.Windows.Forms.Label
        Me.lblPermTicket = New System.Windows.Forms.Label
        Me.fraRefundTicket = New System.Windows.Forms.GroupBox
        Me.lblLockVoucher = New System.Windows.Forms.Label
        Me.cmdChangeB2C = New System.Windows.Forms.Button
        Me.lblPriceGroup = New System.Windows.Forms.Label
        Me.lblLockPriceGroup = New System.Windows.Forms.Label
        Me.txtVoucher = New System.Windows.Forms.TextBox
        Me.lblVoucher = New System.Windows.Forms.Label
        Me.lblB2B = New System.Windows.Forms.Label
        Me.lblLockB2B = New System.Windows.Forms.Label
        Me.lblB2C = New System.Windows.Forms.Label
        Me.lblLockB2C = New System.Windows.Forms.Label
        Me.GComboB2B = New GXCombo.GCombo
        Me.GComboPriceGroup = New GXCombo.GCombo
        Me.updNbUnit = New System.Windows.Forms.VScrollBar
        Me.GnumNbUnit = New GXNumeric.GNumeric
        Me.lblRefundTicket = New System.Windows.Forms.Label
        Me.lblRefundTicketValue = New System.Windows.Forms.Label
        Me.lblTotalPriceValue = New System.Windows.Forms.Label
        Me.lblTotalPrice = New System.Windows.Forms.Label
        Me.lblUnitPrice = New System.Windows.Forms.Label
        Me.lblUnitPriceValue = New System.Windows.Forms.Label
        Me.lblNbUnit = New System.Windows.Forms.Label
        Me.lblNbUnitValue = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lblStatus = New System.Windows.Forms.Label
        Me.fraData.SuspendLayout()
        Me.fraPermTicket.SuspendLayout()
        CType(Me.picFrame, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraRefundTicket.SuspendLayout()
        CType(Me.GComboB2B, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboPriceGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GnumNbUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraData
        '
        Me.fraData.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fraData.Controls.Add(Me.fraPermTicket)
        Me.fraData.Controls.Add(Me.fraRefundTicket)
        Me.fraData.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraData.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraData.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraData.Location = New System.Drawing.Point(10, 12)
        Me.fraData.Name = "fraData"
        Me.fraData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraData.Size = New System.Drawing.Size(585, 372)
        Me.fraData.TabIndex = 0
        Me.fraData.Text = "Frame1"
        '
        'fraPermTicket
        '
        Me.fraPermTicket.BackColor = System.Drawing.SystemColors.Control
        Me.fraPermTicket.Controls.Add(Me.picFrame)
        Me.fraPermTicket.Controls.Add(Me.lblPermUnit)
        Me.fraPermTicket.Controls.Add(Me.lblRemain)
        Me.fraPermTicket.Controls.Add(Me.lblPermTicketValue)
        Me.fraPermTicket.Controls.Add(Me.lblPermTicket)
        Me.fraPermTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraPermTicket.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPermTicket.Location = New System.Drawing.Point(0, 0)
        Me.fraPermTicket.Name = "fraPermTicket"
        Me.fraPermTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraPermTicket.Size = New System.Drawing.Size(575, 64)
        Me.fraPermTicket.TabIndex = 0
        Me.fraPermTicket.TabStop = False
        Me.fraPermTicket.Text = "fraPermTicket"
        '
        'picFrame
        '
        Me.picFrame.BackColor = System.Drawing.SystemColors.Control
        Me.picFrame.Cursor = System.Windows.Forms.Cursors.Default
        Me.picFrame.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picFrame.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picFrame.Image = CType(resources.GetObject("picFrame.Image"), System.Drawing.Image)
        Me.picFrame.Location = New System.Drawing.Point(527, 17)
        Me.picFrame.Name = "picFrame"
        Me.picFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picFrame.Size = New System.Drawing.Size(32, 32)
        Me.picFrame.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picFrame.TabIndex = 22
        Me.picFrame.TabStop = False
        '
        'lblPermUnit
        '
        Me.lblPermUnit.BackColor = System.Drawing.SystemColors.Control
        Me.lblPermUnit.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPermUnit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermUnit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblPermUnit.Location = New System.Drawing.Point(142, 40)
        Me.lblPermUnit.Name = "lblPermUnit"
        Me.lblPermUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPermUnit.Size = New System.Drawing.Size(312, 18)
        Me.lblPermUnit.TabIndex = 3
        Me.lblPermUnit.Text = "lblPermUnit"
        '
        'lblRemain
        '
        Me.lblRemain.AutoSize = True
        Me.lblRemain.BackColor = System.Drawing.SystemColors.Control
        Me.lblRemain.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRemain.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRemain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRemain.Location = New System.Drawing.Point(8, 39)
        Me.lblRemain.Name = "lblRemain"
        Me.lblRemain.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRemain.Size = New System.Drawing.Size(73, 16)
        Me.lblRemain.TabIndex = 2
        Me.lblRemain.Text = "lblRemain :"
        '
        'lblPermTicketValue
        '
        Me.lblPermTicketValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblPermTicketValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPermTicketValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermTicketValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblPermTicketValue.Location = New System.Drawing.Point(142, 15)
        Me.lblPermTicketValue.Name = "lblPermTicketValue"
        Me.lblPermTicketValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPermTicketValue.Size = New System.Drawing.Size(368, 18)
        Me.lblPermTicketValue.TabIndex = 1
        Me.lblPermTicketValue.Text = "lblPermTicketValue"
        '
        'lblPermTicket
        '
        Me.lblPermTicket.AutoSize = True
        Me.lblPermTicket.BackColor = System.Drawing.SystemColors.Control
        Me.lblPermTicket.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPermTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermTicket.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPermTicket.Location = New System.Drawing.Point(8, 17)
        Me.lblPermTicket.Name = "lblPermTicket"
        Me.lblPermTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPermTicket.Size = New System.Drawing.Size(94, 16)
        Me.lblPermTicket.TabIndex = 0
        Me.lblPermTicket.Text = "lblPermTicket :"
        '
        'fraRefundTicket
        '
        Me.fraRefundTicket.BackColor = System.Drawing.SystemColors.Control
        Me.fraRefundTicket.Controls.Add(Me.lblLockVoucher)
        Me.fraRefundTicket.Controls.Add(Me.cmdChangeB2C)
        Me.fraRefundTicket.Controls.Add(Me.lblPriceGroup)
        Me.fraRefundTicket.Controls.Add(Me.lblLockPriceGroup)
        Me.fraRefundTicket.Controls.Add(Me.txtVoucher)
        Me.fraRefundTicket.Controls.Add(Me.lblVoucher)
        Me.fraRefundTicket.Controls.Add(Me.lblB2B)
        Me.fraRefundTicket.Controls.Add(Me.lblLockB2B)
        Me.fraRefundTicket.Controls.Add(Me.lblB2C)
        Me.fraRefundTicket.Controls.Add(Me.lblLockB2C)
        Me.fraRefundTicket.Controls.Add(Me.GComboB2B)
        Me.fraRefundTicket.Controls.Add(Me.GComboPriceGroup)
        Me.fraRefundTicket.Controls.Add(Me.updNbUnit)
        Me.fraRefundTicket.Controls.Add(Me.GnumNbUnit)
        Me.fraRefundTicket.Controls.Add(Me.lblRefundTicket)
        Me.fraRefundTicket.Controls.Add(Me.lblRefundTicketValue)
        Me.fraRefundTicket.Controls.Add(Me.lblTotalPriceValue)
        Me.fraRefundTicket.Controls.Add(Me.lblTotalPrice)
        Me.fraRefundTicket.Controls.Add(Me.lblUnitPrice)
        Me.fraRefundTicket.Controls.Add(Me.lblUnitPriceValue)
        Me.fraRefundTicket.Controls.Add(Me.lblNbUnit)
        Me.fraRefundTicket.Controls.Add(Me.lblNbUnitValue)
        Me.fraRefundTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraRefundTicket.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraRefundTicket.Location = New System.Drawing.Point(0, 70)
        Me.fraRefundTicket.Name = "fraRefundTicket"
        Me.fraRefundTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraRefundTicket.Size = New System.Drawing.Size(573, 294)
        Me.fraRefundTicket.TabIndex = 1
        Me.fraRefundTicket.TabStop = False
        Me.fraRefundTicket.Text = "fraRefundTicket"
        '
        'lblLockVoucher
        '
        Me.lblLockVoucher.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockVoucher.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLockVoucher.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockVoucher.ForeColor = System.Drawing.Color.Purple
        Me.lblLockVoucher.Location = New System.Drawing.Point(147, 119)
        Me.lblLockVoucher.Name = "lblLockVoucher"
        Me.lblLockVoucher.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLockVoucher.Size = New System.Drawing.Size(147, 18)
        Me.lblLockVoucher.TabIndex = 8
        Me.lblLockVoucher.Text = "lblLockVoucher"
        '
        'cmdChangeB2C
        '
        Me.cmdChangeB2C.Image = CType(resources.GetObject("cmdChangeB2C.Image"), System.Drawing.Image)
        Me.cmdChangeB2C.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdChangeB2C.Location = New System.Drawing.Point(504, 22)
        Me.cmdChangeB2C.Name = "cmdChangeB2C"
        Me.cmdChangeB2C.Size = New System.Drawing.Size(55, 55)
        Me.cmdChangeB2C.TabIndex = 2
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
        Me.lblPriceGroup.Location = New System.Drawing.Point(10, 157)
        Me.lblPriceGroup.Name = "lblPriceGroup"
        Me.lblPriceGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPriceGroup.Size = New System.Drawing.Size(121, 17)
        Me.lblPriceGroup.TabIndex = 9
        Me.lblPriceGroup.Text = "lblPriceGroup :"
        '
        'lblLockPriceGroup
        '
        Me.lblLockPriceGroup.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockPriceGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLockPriceGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockPriceGroup.ForeColor = System.Drawing.Color.Purple
        Me.lblLockPriceGroup.Location = New System.Drawing.Point(147, 156)
        Me.lblLockPriceGroup.Name = "lblLockPriceGroup"
        Me.lblLockPriceGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLockPriceGroup.Size = New System.Drawing.Size(363, 18)
        Me.lblLockPriceGroup.TabIndex = 10
        Me.lblLockPriceGroup.Text = "lblLockPriceGroup"
        '
        'txtVoucher
        '
        Me.txtVoucher.AcceptsReturn = True
        Me.txtVoucher.BackColor = System.Drawing.SystemColors.Window
        Me.txtVoucher.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtVoucher.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVoucher.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtVoucher.Location = New System.Drawing.Point(147, 117)
        Me.txtVoucher.MaxLength = 32
        Me.txtVoucher.Name = "txtVoucher"
        Me.txtVoucher.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtVoucher.Size = New System.Drawing.Size(168, 23)
        Me.txtVoucher.TabIndex = 25
        '
        'lblVoucher
        '
        Me.lblVoucher.AutoSize = True
        Me.lblVoucher.BackColor = System.Drawing.Color.Transparent
        Me.lblVoucher.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVoucher.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVoucher.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVoucher.Location = New System.Drawing.Point(10, 120)
        Me.lblVoucher.Name = "lblVoucher"
        Me.lblVoucher.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVoucher.Size = New System.Drawing.Size(94, 16)
        Me.lblVoucher.TabIndex = 6
        Me.lblVoucher.Text = "N° commande:"
        '
        'lblB2B
        '
        Me.lblB2B.BackColor = System.Drawing.SystemColors.Control
        Me.lblB2B.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblB2B.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblB2B.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblB2B.Location = New System.Drawing.Point(10, 89)
        Me.lblB2B.Name = "lblB2B"
        Me.lblB2B.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblB2B.Size = New System.Drawing.Size(121, 17)
        Me.lblB2B.TabIndex = 3
        Me.lblB2B.Text = "lblB2B :"
        '
        'lblLockB2B
        '
        Me.lblLockB2B.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockB2B.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLockB2B.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockB2B.ForeColor = System.Drawing.Color.Purple
        Me.lblLockB2B.Location = New System.Drawing.Point(147, 88)
        Me.lblLockB2B.Name = "lblLockB2B"
        Me.lblLockB2B.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLockB2B.Size = New System.Drawing.Size(363, 18)
        Me.lblLockB2B.TabIndex = 5
        Me.lblLockB2B.Text = "lblLockB2B"
        '
        'lblB2C
        '
        Me.lblB2C.BackColor = System.Drawing.SystemColors.Control
        Me.lblB2C.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblB2C.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblB2C.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblB2C.Location = New System.Drawing.Point(10, 54)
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
        Me.lblLockB2C.Location = New System.Drawing.Point(147, 53)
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
        Me.GComboB2B.Location = New System.Drawing.Point(147, 85)
        Me.GComboB2B.Mask = Nothing
        Me.GComboB2B.MaxLength = CType(5, Short)
        Me.GComboB2B.Name = "GComboB2B"
        Me.GComboB2B.SelectedIndex = -1
        Me.GComboB2B.Size = New System.Drawing.Size(412, 25)
        Me.GComboB2B.SQL = Nothing
        Me.GComboB2B.TabIndex = 22
        Me.GComboB2B.Tabul = False
        Me.GComboB2B.TextProportion = 0.2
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
        Me.GComboPriceGroup.Location = New System.Drawing.Point(147, 153)
        Me.GComboPriceGroup.Mask = Nothing
        Me.GComboPriceGroup.MaxLength = CType(5, Short)
        Me.GComboPriceGroup.Name = "GComboPriceGroup"
        Me.GComboPriceGroup.SelectedIndex = -1
        Me.GComboPriceGroup.Size = New System.Drawing.Size(412, 25)
        Me.GComboPriceGroup.SQL = Nothing
        Me.GComboPriceGroup.TabIndex = 11
        Me.GComboPriceGroup.Tabul = False
        Me.GComboPriceGroup.TextProportion = 0.2
        Me.GComboPriceGroup.UpperLower = False
        Me.GComboPriceGroup.VisibleText = True
        '
        'updNbUnit
        '
        Me.updNbUnit.Location = New System.Drawing.Point(147, 217)
        Me.updNbUnit.Name = "updNbUnit"
        Me.updNbUnit.Size = New System.Drawing.Size(16, 24)
        Me.updNbUnit.TabIndex = 15
        '
        'GnumNbUnit
        '
        Me.GnumNbUnit.BackColor = System.Drawing.SystemColors.Window
        Me.GnumNbUnit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GnumNbUnit.FontSize = CType(10, Short)
        Me.GnumNbUnit.GAllowEmpty = False
        Me.GnumNbUnit.GEnabled = True
        Me.GnumNbUnit.Location = New System.Drawing.Point(147, 217)
        Me.GnumNbUnit.Name = "GnumNbUnit"
        Me.GnumNbUnit.Negative = False
        Me.GnumNbUnit.Size = New System.Drawing.Size(100, 23)
        Me.GnumNbUnit.TabIndex = 5
        Me.GnumNbUnit.ViewFormat = ""
        '
        'lblRefundTicket
        '
        Me.lblRefundTicket.AutoSize = True
        Me.lblRefundTicket.BackColor = System.Drawing.SystemColors.Control
        Me.lblRefundTicket.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRefundTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRefundTicket.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRefundTicket.Location = New System.Drawing.Point(10, 190)
        Me.lblRefundTicket.Name = "lblRefundTicket"
        Me.lblRefundTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRefundTicket.Size = New System.Drawing.Size(108, 16)
        Me.lblRefundTicket.TabIndex = 12
        Me.lblRefundTicket.Text = "lblRefundTicket  :"
        '
        'lblRefundTicketValue
        '
        Me.lblRefundTicketValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblRefundTicketValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRefundTicketValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRefundTicketValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblRefundTicketValue.Location = New System.Drawing.Point(147, 191)
        Me.lblRefundTicketValue.Name = "lblRefundTicketValue"
        Me.lblRefundTicketValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRefundTicketValue.Size = New System.Drawing.Size(312, 18)
        Me.lblRefundTicketValue.TabIndex = 13
        Me.lblRefundTicketValue.Text = "lblRefundTicketValue"
        '
        'lblTotalPriceValue
        '
        Me.lblTotalPriceValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblTotalPriceValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTotalPriceValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalPriceValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblTotalPriceValue.Location = New System.Drawing.Point(147, 265)
        Me.lblTotalPriceValue.Name = "lblTotalPriceValue"
        Me.lblTotalPriceValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTotalPriceValue.Size = New System.Drawing.Size(262, 17)
        Me.lblTotalPriceValue.TabIndex = 19
        Me.lblTotalPriceValue.Text = "lblTotalPriceValue"
        '
        'lblTotalPrice
        '
        Me.lblTotalPrice.BackColor = System.Drawing.SystemColors.Control
        Me.lblTotalPrice.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTotalPrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalPrice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTotalPrice.Location = New System.Drawing.Point(10, 267)
        Me.lblTotalPrice.Name = "lblTotalPrice"
        Me.lblTotalPrice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTotalPrice.Size = New System.Drawing.Size(114, 17)
        Me.lblTotalPrice.TabIndex = 18
        Me.lblTotalPrice.Text = "lblTotalPrice :"
        '
        'lblUnitPrice
        '
        Me.lblUnitPrice.BackColor = System.Drawing.SystemColors.Control
        Me.lblUnitPrice.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUnitPrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnitPrice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUnitPrice.Location = New System.Drawing.Point(10, 243)
        Me.lblUnitPrice.Name = "lblUnitPrice"
        Me.lblUnitPrice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUnitPrice.Size = New System.Drawing.Size(114, 17)
        Me.lblUnitPrice.TabIndex = 16
        Me.lblUnitPrice.Text = "lblUnitPrice  :"
        '
        'lblUnitPriceValue
        '
        Me.lblUnitPriceValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblUnitPriceValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUnitPriceValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnitPriceValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblUnitPriceValue.Location = New System.Drawing.Point(147, 244)
        Me.lblUnitPriceValue.Name = "lblUnitPriceValue"
        Me.lblUnitPriceValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUnitPriceValue.Size = New System.Drawing.Size(262, 18)
        Me.lblUnitPriceValue.TabIndex = 17
        Me.lblUnitPriceValue.Text = "lblUnitPriceValue"
        '
        'lblNbUnit
        '
        Me.lblNbUnit.BackColor = System.Drawing.SystemColors.Control
        Me.lblNbUnit.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNbUnit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNbUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNbUnit.Location = New System.Drawing.Point(10, 220)
        Me.lblNbUnit.Name = "lblNbUnit"
        Me.lblNbUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNbUnit.Size = New System.Drawing.Size(114, 17)
        Me.lblNbUnit.TabIndex = 14
        Me.lblNbUnit.Text = "lblNbUnit :"
        '
        'lblNbUnitValue
        '
        Me.lblNbUnitValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblNbUnitValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNbUnitValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblNbUnitValue.ForeColor = System.Drawing.Color.Purple
        Me.lblNbUnitValue.Location = New System.Drawing.Point(147, 219)
        Me.lblNbUnitValue.Name = "lblNbUnitValue"
        Me.lblNbUnitValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNbUnitValue.Size = New System.Drawing.Size(146, 17)
        Me.lblNbUnitValue.TabIndex = 16
        Me.lblNbUnitValue.Text = "lblNbUnit"
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(428, 409)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(514, 409)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.Red
        Me.lblStatus.Location = New System.Drawing.Point(0, 445)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStatus.Size = New System.Drawing.Size(600, 16)
        Me.lblStatus.TabIndex = 3
        Me.lblStatus.Text = "lblStatus"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmSDRefund
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.ClientSize = New System.Drawing.Size(600, 461)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.fraData)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSDRefund"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSDRefund"
        Me.fraData.ResumeLayout(False)
        Me.fraPermTicket.ResumeLayout(False)
        Me.fraPermTicket.PerformLayout()
        CType(Me.picFrame, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraRefundTicket.ResumeLayout(False)
        Me.fraRefundTicket.PerformLayout()
        CType(Me.GComboB2B, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboPriceGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GnumNbUnit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
