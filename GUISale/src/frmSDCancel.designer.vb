<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSDCancel
#Region "Windows Form Designer generated code "
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSDCancel))
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lblStatus = New System.Windows.Forms.Label
        Me.lblB2C = New System.Windows.Forms.Label
        Me.lblLockB2C = New System.Windows.Forms.Label
        Me.txtVoucher = New System.Windows.Forms.TextBox
        Me.lblVoucher = New System.Windows.Forms.Label
        Me.lblB2B = New System.Windows.Forms.Label
        Me.lblLockB2B = New System.Windows.Forms.Label
        Me.lblTicketCode = New System.Windows.Forms.Label
        Me.mskStartValidityDate = New GXMask.GMask
        Me.mskTicketPrice = New GXNumeric.GNumeric
        Me.lblStartValidityDate = New System.Windows.Forms.Label
        Me.lblTicketPrice = New System.Windows.Forms.Label
        Me.lblTicket = New System.Windows.Forms.Label
        Me.lblPriceGroup = New System.Windows.Forms.Label
        Me.lblLockPriceGroup = New System.Windows.Forms.Label
        Me.lblTicketPriceValue = New System.Windows.Forms.Label
        Me.cmdChangeB2C = New System.Windows.Forms.Button
        Me.GComboB2B = New GXCombo.GCombo
        Me.GComboPriceGroup = New GXCombo.GCombo
        Me.lblLockVoucher = New System.Windows.Forms.Label
        Me.lblStartValidityDateValue = New System.Windows.Forms.Label
        Me.picFrame = New System.Windows.Forms.PictureBox
        CType(Me.mskStartValidityDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskTicketPrice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboB2B, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboPriceGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFrame, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(481, 256)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 21
        Me.cmdCancel.Text = "&Fermer"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(395, 256)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 20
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
        Me.lblStatus.Location = New System.Drawing.Point(0, 286)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStatus.Size = New System.Drawing.Size(596, 15)
        Me.lblStatus.TabIndex = 22
        Me.lblStatus.Text = "lblStatus"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblB2C
        '
        Me.lblB2C.BackColor = System.Drawing.SystemColors.Control
        Me.lblB2C.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblB2C.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblB2C.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblB2C.Location = New System.Drawing.Point(12, 44)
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
        Me.lblLockB2C.Location = New System.Drawing.Point(149, 43)
        Me.lblLockB2C.Name = "lblLockB2C"
        Me.lblLockB2C.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLockB2C.Size = New System.Drawing.Size(320, 18)
        Me.lblLockB2C.TabIndex = 1
        Me.lblLockB2C.Text = "lblLockB2C"
        '
        'txtVoucher
        '
        Me.txtVoucher.AcceptsReturn = True
        Me.txtVoucher.BackColor = System.Drawing.SystemColors.Window
        Me.txtVoucher.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtVoucher.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVoucher.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtVoucher.Location = New System.Drawing.Point(149, 107)
        Me.txtVoucher.MaxLength = 32
        Me.txtVoucher.Name = "txtVoucher"
        Me.txtVoucher.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtVoucher.Size = New System.Drawing.Size(168, 23)
        Me.txtVoucher.TabIndex = 8
        '
        'lblVoucher
        '
        Me.lblVoucher.AutoSize = True
        Me.lblVoucher.BackColor = System.Drawing.Color.Transparent
        Me.lblVoucher.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVoucher.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVoucher.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVoucher.Location = New System.Drawing.Point(12, 110)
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
        Me.lblB2B.Location = New System.Drawing.Point(12, 79)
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
        Me.lblLockB2B.Location = New System.Drawing.Point(149, 78)
        Me.lblLockB2B.Name = "lblLockB2B"
        Me.lblLockB2B.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLockB2B.Size = New System.Drawing.Size(363, 18)
        Me.lblLockB2B.TabIndex = 4
        Me.lblLockB2B.Text = "lblLockB2B"
        '
        'lblTicketCode
        '
        Me.lblTicketCode.AutoSize = True
        Me.lblTicketCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTicketCode.ForeColor = System.Drawing.Color.Green
        Me.lblTicketCode.Location = New System.Drawing.Point(146, 179)
        Me.lblTicketCode.Name = "lblTicketCode"
        Me.lblTicketCode.Size = New System.Drawing.Size(92, 16)
        Me.lblTicketCode.TabIndex = 13
        Me.lblTicketCode.Text = "lblTicketCode"
        '
        'mskStartValidityDate
        '
        Me.mskStartValidityDate.BackColor = System.Drawing.SystemColors.Window
        Me.mskStartValidityDate.BorderStyle = CType(1, Short)
        Me.mskStartValidityDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskStartValidityDate.FontBold = False
        Me.mskStartValidityDate.FontSize = 10
        Me.mskStartValidityDate.GEnabled = True
        Me.mskStartValidityDate.Location = New System.Drawing.Point(152, 210)
        Me.mskStartValidityDate.Mask = "##/##/####"
        Me.mskStartValidityDate.MaxLength = 0
        Me.mskStartValidityDate.Name = "mskStartValidityDate"
        Me.mskStartValidityDate.PasswordChar = Nothing
        Me.mskStartValidityDate.PromptInclude = True
        Me.mskStartValidityDate.Size = New System.Drawing.Size(105, 23)
        Me.mskStartValidityDate.TabIndex = 23
        Me.mskStartValidityDate.UpperLower = True
        '
        'mskTicketPrice
        '
        Me.mskTicketPrice.BackColor = System.Drawing.SystemColors.Window
        Me.mskTicketPrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskTicketPrice.FontSize = 10
        Me.mskTicketPrice.GAllowEmpty = False
        Me.mskTicketPrice.GEnabled = True
        Me.mskTicketPrice.Location = New System.Drawing.Point(397, 210)
        Me.mskTicketPrice.Name = "mskTicketPrice"
        Me.mskTicketPrice.Negative = False
        Me.mskTicketPrice.Size = New System.Drawing.Size(105, 23)
        Me.mskTicketPrice.TabIndex = 19
        Me.mskTicketPrice.ViewFormat = ""
        Me.mskTicketPrice.Visible = False
        '
        'lblStartValidityDate
        '
        Me.lblStartValidityDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblStartValidityDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStartValidityDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartValidityDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartValidityDate.Location = New System.Drawing.Point(12, 213)
        Me.lblStartValidityDate.Name = "lblStartValidityDate"
        Me.lblStartValidityDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStartValidityDate.Size = New System.Drawing.Size(130, 17)
        Me.lblStartValidityDate.TabIndex = 14
        Me.lblStartValidityDate.Text = "lblStartValidityDate :"
        '
        'lblTicketPrice
        '
        Me.lblTicketPrice.BackColor = System.Drawing.SystemColors.Control
        Me.lblTicketPrice.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTicketPrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTicketPrice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTicketPrice.Location = New System.Drawing.Point(293, 213)
        Me.lblTicketPrice.Name = "lblTicketPrice"
        Me.lblTicketPrice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTicketPrice.Size = New System.Drawing.Size(90, 17)
        Me.lblTicketPrice.TabIndex = 17
        Me.lblTicketPrice.Text = "lblTicketPrice :"
        Me.lblTicketPrice.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblTicket
        '
        Me.lblTicket.AutoSize = True
        Me.lblTicket.BackColor = System.Drawing.SystemColors.Control
        Me.lblTicket.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTicket.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTicket.Location = New System.Drawing.Point(12, 179)
        Me.lblTicket.Name = "lblTicket"
        Me.lblTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTicket.Size = New System.Drawing.Size(64, 16)
        Me.lblTicket.TabIndex = 12
        Me.lblTicket.Text = "lblTicket :"
        '
        'lblPriceGroup
        '
        Me.lblPriceGroup.BackColor = System.Drawing.SystemColors.Control
        Me.lblPriceGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPriceGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPriceGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPriceGroup.Location = New System.Drawing.Point(12, 147)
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
        Me.lblLockPriceGroup.Location = New System.Drawing.Point(149, 146)
        Me.lblLockPriceGroup.Name = "lblLockPriceGroup"
        Me.lblLockPriceGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLockPriceGroup.Size = New System.Drawing.Size(363, 18)
        Me.lblLockPriceGroup.TabIndex = 10
        Me.lblLockPriceGroup.Text = "lblLockPriceGroup"
        '
        'lblTicketPriceValue
        '
        Me.lblTicketPriceValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTicketPriceValue.ForeColor = System.Drawing.Color.Purple
        Me.lblTicketPriceValue.Location = New System.Drawing.Point(394, 212)
        Me.lblTicketPriceValue.Name = "lblTicketPriceValue"
        Me.lblTicketPriceValue.Size = New System.Drawing.Size(118, 19)
        Me.lblTicketPriceValue.TabIndex = 18
        '
        'cmdChangeB2C
        '
        Me.cmdChangeB2C.Image = CType(resources.GetObject("cmdChangeB2C.Image"), System.Drawing.Image)
        Me.cmdChangeB2C.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdChangeB2C.Location = New System.Drawing.Point(506, 12)
        Me.cmdChangeB2C.Name = "cmdChangeB2C"
        Me.cmdChangeB2C.Size = New System.Drawing.Size(55, 55)
        Me.cmdChangeB2C.TabIndex = 2
        Me.cmdChangeB2C.Text = "B2C"
        Me.cmdChangeB2C.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdChangeB2C.UseVisualStyleBackColor = True
        '
        'GComboB2B
        '
        Me.GComboB2B.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboB2B.BoundColumn = Nothing
        Me.GComboB2B.BoundText = ""
        Me.GComboB2B.DSN = Nothing
        Me.GComboB2B.FontSize = 10
        Me.GComboB2B.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboB2B.GEnabled = True
        Me.GComboB2B.ListField = Nothing
        Me.GComboB2B.Location = New System.Drawing.Point(149, 75)
        Me.GComboB2B.Mask = Nothing
        Me.GComboB2B.MaxLength = 5
        Me.GComboB2B.Name = "GComboB2B"
        Me.GComboB2B.SelectedIndex = -1
        Me.GComboB2B.Size = New System.Drawing.Size(412, 25)
        Me.GComboB2B.SQL = Nothing
        Me.GComboB2B.TabIndex = 5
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
        Me.GComboPriceGroup.FontSize = 10
        Me.GComboPriceGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboPriceGroup.GEnabled = True
        Me.GComboPriceGroup.ListField = Nothing
        Me.GComboPriceGroup.Location = New System.Drawing.Point(149, 143)
        Me.GComboPriceGroup.Mask = Nothing
        Me.GComboPriceGroup.MaxLength = 5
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
        'lblLockVoucher
        '
        Me.lblLockVoucher.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockVoucher.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLockVoucher.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockVoucher.ForeColor = System.Drawing.Color.Purple
        Me.lblLockVoucher.Location = New System.Drawing.Point(149, 109)
        Me.lblLockVoucher.Name = "lblLockVoucher"
        Me.lblLockVoucher.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLockVoucher.Size = New System.Drawing.Size(147, 18)
        Me.lblLockVoucher.TabIndex = 7
        Me.lblLockVoucher.Text = "lblLockVoucher"
        '
        'lblStartValidityDateValue
        '
        Me.lblStartValidityDateValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartValidityDateValue.ForeColor = System.Drawing.Color.Green
        Me.lblStartValidityDateValue.Location = New System.Drawing.Point(153, 212)
        Me.lblStartValidityDateValue.Name = "lblStartValidityDateValue"
        Me.lblStartValidityDateValue.Size = New System.Drawing.Size(118, 19)
        Me.lblStartValidityDateValue.TabIndex = 16
        '
        'picFrame
        '
        Me.picFrame.BackColor = System.Drawing.SystemColors.Control
        Me.picFrame.Cursor = System.Windows.Forms.Cursors.Default
        Me.picFrame.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picFrame.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picFrame.Image = CType(resources.GetObject("picFrame.Image"), System.Drawing.Image)
        Me.picFrame.Location = New System.Drawing.Point(529, 201)
        Me.picFrame.Name = "picFrame"
        Me.picFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picFrame.Size = New System.Drawing.Size(32, 32)
        Me.picFrame.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picFrame.TabIndex = 26
        Me.picFrame.TabStop = False
        '
        'frmSDCancel
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(596, 301)
        Me.Controls.Add(Me.picFrame)
        Me.Controls.Add(Me.lblStartValidityDateValue)
        Me.Controls.Add(Me.lblLockVoucher)
        Me.Controls.Add(Me.cmdChangeB2C)
        Me.Controls.Add(Me.lblTicketCode)
        Me.Controls.Add(Me.lblStartValidityDate)
        Me.Controls.Add(Me.lblTicketPrice)
        Me.Controls.Add(Me.lblTicket)
        Me.Controls.Add(Me.lblPriceGroup)
        Me.Controls.Add(Me.lblLockPriceGroup)
        Me.Controls.Add(Me.txtVoucher)
        Me.Controls.Add(Me.lblVoucher)
        Me.Controls.Add(Me.lblB2B)
        Me.Controls.Add(Me.lblLockB2B)
        Me.Controls.Add(Me.lblB2C)
        Me.Controls.Add(Me.lblLockB2C)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GComboB2B)
        Me.Controls.Add(Me.GComboPriceGroup)
        Me.Controls.Add(Me.lblTicketPriceValue)
        Me.Controls.Add(Me.mskTicketPrice)
        Me.Controls.Add(Me.mskStartValidityDate)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSDCancel"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSDCancel"
        CType(Me.mskStartValidityDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskTicketPrice, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboB2B, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboPriceGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFrame, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents lblB2C As System.Windows.Forms.Label
	Public WithEvents lblLockB2C As System.Windows.Forms.Label
	Public WithEvents txtVoucher As System.Windows.Forms.TextBox
	Public WithEvents lblVoucher As System.Windows.Forms.Label
	Public WithEvents lblB2B As System.Windows.Forms.Label
	Public WithEvents lblLockB2B As System.Windows.Forms.Label
	Friend WithEvents lblTicketCode As System.Windows.Forms.Label
	Friend WithEvents mskStartValidityDate As GXMask.GMask
	Public WithEvents mskTicketPrice As GXNumeric.GNumeric
	Public WithEvents lblStartValidityDate As System.Windows.Forms.Label
	Public WithEvents lblTicketPrice As System.Windows.Forms.Label
	Public WithEvents lblTicket As System.Windows.Forms.Label
	Public WithEvents lblPriceGroup As System.Windows.Forms.Label
	Public WithEvents lblLockPriceGroup As System.Windows.Forms.Label
	Friend WithEvents lblTicketPriceValue As System.Windows.Forms.Label
    Friend WithEvents cmdChangeB2C As System.Windows.Forms.Button
    Public WithEvents GComboB2B As GXCombo.GCombo
	Public WithEvents GComboPriceGroup As GXCombo.GCombo
	Public WithEvents lblLockVoucher As System.Windows.Forms.Label
    Friend WithEvents lblStartValidityDateValue As System.Windows.Forms.Label
    Public WithEvents picFrame As System.Windows.Forms.PictureBox
	Public WithEvents lblStatus As System.Windows.Forms.Label
#End Region 
End Class
