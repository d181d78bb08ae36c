<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmCancel
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCancel))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.fraUser = New System.Windows.Forms.Panel
		Me.GcboCashDeskModel = New GXCombo.GCombo
		Me.mskUser = New GXMask.GMask
		Me.lblCashDeskModel = New System.Windows.Forms.Label
		Me.lblUser = New System.Windows.Forms.Label
		Me.fraNumber = New System.Windows.Forms.Panel
		Me.txtNumFirstTicket = New GXNumeric.GNumeric
		Me.mskCashDesk = New GXMask.GMask
		Me.lblNumFirstTicket = New System.Windows.Forms.Label
		Me.lblInterval = New System.Windows.Forms.Label
		Me.lblNumLastTicket = New System.Windows.Forms.Label
		Me.lblCashDesk = New System.Windows.Forms.Label
		Me.fraCancel = New System.Windows.Forms.GroupBox
		Me.mskDate = New GXMask.GMask
		Me.mskTime = New GXMask.GMask
		Me.lblHour = New System.Windows.Forms.Label
		Me.lblDate = New System.Windows.Forms.Label
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.fraUser.SuspendLayout()
		CType(Me.GcboCashDeskModel, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskUser, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraNumber.SuspendLayout()
		CType(Me.txtNumFirstTicket, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskCashDesk, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraCancel.SuspendLayout()
		CType(Me.mskDate, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskTime, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.fraUser.BackColor = System.Drawing.SystemColors.Control
		Me.fraUser.Controls.Add(Me.GcboCashDeskModel)
		Me.fraUser.Controls.Add(Me.mskUser)
		Me.fraUser.Controls.Add(Me.lblCashDeskModel)
		Me.fraUser.Controls.Add(Me.lblUser)
		Me.fraUser.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraUser.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraUser.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraUser.Location = New System.Drawing.Point(6, 136)
		Me.fraUser.Name = "fraUser"
		Me.fraUser.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraUser.Size = New System.Drawing.Size(378, 73)
		Me.fraUser.TabIndex = 12
		Me.fraUser.Text = "Frame1"
		Me.GcboCashDeskModel.BackColor = System.Drawing.SystemColors.Window
		Me.GcboCashDeskModel.BoundColumn = Nothing
		Me.GcboCashDeskModel.BoundText = ""
		Me.GcboCashDeskModel.DSN = Nothing
		Me.GcboCashDeskModel.FontSize = CType(10, Short)
		Me.GcboCashDeskModel.GEnabled = True
		Me.GcboCashDeskModel.ListField = Nothing
		Me.GcboCashDeskModel.Location = New System.Drawing.Point(120, 8)
		Me.GcboCashDeskModel.Mask = Nothing
		Me.GcboCashDeskModel.MaxLength = CType(0, Short)
		Me.GcboCashDeskModel.Name = "GcboCashDeskModel"
		Me.GcboCashDeskModel.SelectedIndex = -1
		Me.GcboCashDeskModel.Size = New System.Drawing.Size(256, 25)
		Me.GcboCashDeskModel.SQL = Nothing
		Me.GcboCashDeskModel.TabIndex = 14
		Me.GcboCashDeskModel.Tabul = False
		Me.GcboCashDeskModel.TextProportion = 0.25
		Me.GcboCashDeskModel.UpperLower = False
		Me.GcboCashDeskModel.VisibleText = True
		Me.mskUser.BackColor = System.Drawing.SystemColors.Window
		Me.mskUser.BorderStyle = CType(1, Short)
		Me.mskUser.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskUser.FontBold = False
		Me.mskUser.FontSize = CType(10, Short)
		Me.mskUser.GEnabled = True
		Me.mskUser.Location = New System.Drawing.Point(120, 44)
		Me.mskUser.Mask = Nothing
		Me.mskUser.MaxLength = CType(5, Short)
		Me.mskUser.Name = "mskUser"
		Me.mskUser.PasswordChar = ""
		Me.mskUser.PromptInclude = False
		Me.mskUser.Size = New System.Drawing.Size(66, 23)
		Me.mskUser.TabIndex = 16
		Me.mskUser.UpperLower = False
		Me.lblCashDeskModel.AutoSize = True
		Me.lblCashDeskModel.BackColor = System.Drawing.SystemColors.Control
		Me.lblCashDeskModel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCashDeskModel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCashDeskModel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCashDeskModel.Location = New System.Drawing.Point(8, 13)
		Me.lblCashDeskModel.Name = "lblCashDeskModel"
		Me.lblCashDeskModel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCashDeskModel.Size = New System.Drawing.Size(98, 16)
		Me.lblCashDeskModel.TabIndex = 13
		Me.lblCashDeskModel.Text = "Point de vente :"
		Me.lblUser.AutoSize = True
		Me.lblUser.BackColor = System.Drawing.SystemColors.Control
		Me.lblUser.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUser.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUser.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUser.Location = New System.Drawing.Point(8, 48)
		Me.lblUser.Name = "lblUser"
		Me.lblUser.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUser.Size = New System.Drawing.Size(74, 16)
		Me.lblUser.TabIndex = 15
		Me.lblUser.Text = "Utilisateur :"
		Me.fraNumber.BackColor = System.Drawing.SystemColors.Control
		Me.fraNumber.Controls.Add(Me.txtNumFirstTicket)
		Me.fraNumber.Controls.Add(Me.mskCashDesk)
		Me.fraNumber.Controls.Add(Me.lblNumFirstTicket)
		Me.fraNumber.Controls.Add(Me.lblInterval)
		Me.fraNumber.Controls.Add(Me.lblNumLastTicket)
		Me.fraNumber.Controls.Add(Me.lblCashDesk)
		Me.fraNumber.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraNumber.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraNumber.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraNumber.Location = New System.Drawing.Point(6, 56)
		Me.fraNumber.Name = "fraNumber"
		Me.fraNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraNumber.Size = New System.Drawing.Size(378, 73)
		Me.fraNumber.TabIndex = 5
		Me.fraNumber.Text = "Frame1"
		Me.txtNumFirstTicket.BackColor = System.Drawing.SystemColors.Window
		Me.txtNumFirstTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtNumFirstTicket.FontSize = CType(10, Short)
		Me.txtNumFirstTicket.GAllowEmpty = False
		Me.txtNumFirstTicket.GEnabled = True
		Me.txtNumFirstTicket.Location = New System.Drawing.Point(120, 8)
		Me.txtNumFirstTicket.Name = "txtNumFirstTicket"
		Me.txtNumFirstTicket.Negative = False
		Me.txtNumFirstTicket.Size = New System.Drawing.Size(67, 23)
		Me.txtNumFirstTicket.TabIndex = 7
		Me.txtNumFirstTicket.ViewFormat = ""
		Me.mskCashDesk.BackColor = System.Drawing.SystemColors.Window
		Me.mskCashDesk.BorderStyle = CType(1, Short)
		Me.mskCashDesk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskCashDesk.FontBold = False
		Me.mskCashDesk.FontSize = CType(10, Short)
		Me.mskCashDesk.GEnabled = True
		Me.mskCashDesk.Location = New System.Drawing.Point(120, 44)
		Me.mskCashDesk.Mask = Nothing
		Me.mskCashDesk.MaxLength = CType(5, Short)
		Me.mskCashDesk.Name = "mskCashDesk"
		Me.mskCashDesk.PasswordChar = ""
		Me.mskCashDesk.PromptInclude = False
		Me.mskCashDesk.Size = New System.Drawing.Size(66, 23)
		Me.mskCashDesk.TabIndex = 11
		Me.mskCashDesk.UpperLower = False
		Me.lblNumFirstTicket.AutoSize = True
		Me.lblNumFirstTicket.BackColor = System.Drawing.SystemColors.Control
		Me.lblNumFirstTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNumFirstTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNumFirstTicket.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNumFirstTicket.Location = New System.Drawing.Point(8, 12)
		Me.lblNumFirstTicket.Name = "lblNumFirstTicket"
		Me.lblNumFirstTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNumFirstTicket.Size = New System.Drawing.Size(62, 16)
		Me.lblNumFirstTicket.TabIndex = 6
		Me.lblNumFirstTicket.Text = "Numéro :"
		Me.lblInterval.AutoSize = True
		Me.lblInterval.BackColor = System.Drawing.SystemColors.Control
		Me.lblInterval.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblInterval.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblInterval.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblInterval.Location = New System.Drawing.Point(216, 12)
		Me.lblInterval.Name = "lblInterval"
		Me.lblInterval.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblInterval.Size = New System.Drawing.Size(15, 16)
		Me.lblInterval.TabIndex = 8
		Me.lblInterval.Text = "à"
		Me.lblNumLastTicket.AutoSize = True
		Me.lblNumLastTicket.BackColor = System.Drawing.SystemColors.Control
		Me.lblNumLastTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNumLastTicket.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNumLastTicket.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNumLastTicket.Location = New System.Drawing.Point(256, 12)
		Me.lblNumLastTicket.Name = "lblNumLastTicket"
		Me.lblNumLastTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNumLastTicket.Size = New System.Drawing.Size(16, 16)
		Me.lblNumLastTicket.TabIndex = 9
		Me.lblNumLastTicket.Text = "0"
		Me.lblCashDesk.AutoSize = True
		Me.lblCashDesk.BackColor = System.Drawing.SystemColors.Control
		Me.lblCashDesk.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCashDesk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCashDesk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCashDesk.Location = New System.Drawing.Point(8, 48)
		Me.lblCashDesk.Name = "lblCashDesk"
		Me.lblCashDesk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCashDesk.Size = New System.Drawing.Size(54, 16)
		Me.lblCashDesk.TabIndex = 10
		Me.lblCashDesk.Text = "Caisse :"
		Me.fraCancel.BackColor = System.Drawing.SystemColors.Control
		Me.fraCancel.Controls.Add(Me.mskDate)
		Me.fraCancel.Controls.Add(Me.mskTime)
		Me.fraCancel.Controls.Add(Me.lblHour)
		Me.fraCancel.Controls.Add(Me.lblDate)
		Me.fraCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraCancel.Location = New System.Drawing.Point(6, 0)
		Me.fraCancel.Name = "fraCancel"
		Me.fraCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraCancel.Size = New System.Drawing.Size(378, 52)
		Me.fraCancel.TabIndex = 0
		Me.fraCancel.TabStop = False
		Me.mskDate.BackColor = System.Drawing.SystemColors.Window
		Me.mskDate.BorderStyle = CType(1, Short)
		Me.mskDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskDate.FontBold = False
		Me.mskDate.FontSize = CType(10, Short)
		Me.mskDate.GEnabled = True
		Me.mskDate.Location = New System.Drawing.Point(60, 18)
		Me.mskDate.Mask = "##/##/####"
		Me.mskDate.MaxLength = CType(0, Short)
		Me.mskDate.Name = "mskDate"
		Me.mskDate.PasswordChar = Nothing
		Me.mskDate.PromptInclude = True
		Me.mskDate.Size = New System.Drawing.Size(92, 23)
		Me.mskDate.TabIndex = 2
		Me.mskDate.UpperLower = True
		Me.mskTime.BackColor = System.Drawing.SystemColors.Window
		Me.mskTime.BorderStyle = CType(1, Short)
		Me.mskTime.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskTime.FontBold = False
		Me.mskTime.FontSize = CType(10, Short)
		Me.mskTime.GEnabled = True
		Me.mskTime.Location = New System.Drawing.Point(264, 18)
		Me.mskTime.Mask = "##:##:##"
		Me.mskTime.MaxLength = CType(0, Short)
		Me.mskTime.Name = "mskTime"
		Me.mskTime.PasswordChar = ""
		Me.mskTime.PromptInclude = True
		Me.mskTime.Size = New System.Drawing.Size(80, 23)
		Me.mskTime.TabIndex = 4
		Me.mskTime.UpperLower = True
		Me.lblHour.AutoSize = True
		Me.lblHour.BackColor = System.Drawing.SystemColors.Control
		Me.lblHour.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblHour.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblHour.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblHour.Location = New System.Drawing.Point(192, 21)
		Me.lblHour.Name = "lblHour"
		Me.lblHour.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblHour.Size = New System.Drawing.Size(51, 16)
		Me.lblHour.TabIndex = 3
		Me.lblHour.Text = "Heure :"
		Me.lblDate.AutoSize = True
		Me.lblDate.BackColor = System.Drawing.SystemColors.Control
		Me.lblDate.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDate.Location = New System.Drawing.Point(12, 21)
		Me.lblDate.Name = "lblDate"
		Me.lblDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDate.Size = New System.Drawing.Size(43, 16)
		Me.lblDate.TabIndex = 1
		Me.lblDate.Text = "Date :"
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(232, 222)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(152, 27)
		Me.cmdCancel.TabIndex = 18
		Me.cmdCancel.Text = "&Annuler l'opération"
		Me.cmdCancel.UseVisualStyleBackColor = True
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(146, 222)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(80, 27)
		Me.cmdOK.TabIndex = 17
		Me.cmdOK.Text = "&OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(390, 258)
		Me.Controls.Add(Me.fraUser)
		Me.Controls.Add(Me.fraNumber)
		Me.Controls.Add(Me.fraCancel)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmCancel"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Titres annulés"
		Me.fraUser.ResumeLayout(False)
		Me.fraUser.PerformLayout()
		CType(Me.GcboCashDeskModel, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskUser, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraNumber.ResumeLayout(False)
		Me.fraNumber.PerformLayout()
		CType(Me.txtNumFirstTicket, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskCashDesk, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraCancel.ResumeLayout(False)
		Me.fraCancel.PerformLayout()
		CType(Me.mskDate, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskTime, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents GcboCashDeskModel As GXCombo.GCombo
	Public WithEvents mskUser As GXMask.GMask
	Public WithEvents lblCashDeskModel As System.Windows.Forms.Label
	Public WithEvents lblUser As System.Windows.Forms.Label
	Public WithEvents fraUser As System.Windows.Forms.Panel
	Public WithEvents txtNumFirstTicket As GXNumeric.GNumeric
	Public WithEvents mskCashDesk As GXMask.GMask
	Public WithEvents lblNumFirstTicket As System.Windows.Forms.Label
	Public WithEvents lblInterval As System.Windows.Forms.Label
	Public WithEvents lblNumLastTicket As System.Windows.Forms.Label
	Public WithEvents lblCashDesk As System.Windows.Forms.Label
	Public WithEvents fraNumber As System.Windows.Forms.Panel
	Public WithEvents mskTime As GXMask.GMask
	Public WithEvents lblHour As System.Windows.Forms.Label
	Public WithEvents lblDate As System.Windows.Forms.Label
	Public WithEvents fraCancel As System.Windows.Forms.GroupBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents mskDate As GXMask.GMask
	Public WithEvents cmdOK As System.Windows.Forms.Button
#End Region 
End Class
