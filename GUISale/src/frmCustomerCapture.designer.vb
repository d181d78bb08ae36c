Option Strict Off
Option Explicit On
Partial Class frmCustomerCapture
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso Not components Is Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCustomerCapture))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)

		Me.fraComment = New System.Windows.Forms.GroupBox
		Me.mskComment = New System.Windows.Forms.TextBox
		Me.pctCustomerCap = New System.Windows.Forms.PictureBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.fraAdress = New System.Windows.Forms.GroupBox
		Me.mskAdress1 = New GXMask.GMask
		Me.mskAdress2 = New GXMask.GMask
		Me.mskAdress3 = New GXMask.GMask
		Me.mskPostCode = New GXMask.GMask
		Me.mskTown = New GXMask.GMask
		Me.lblTown = New System.Windows.Forms.Label
		Me.lblPostCode = New System.Windows.Forms.Label
		Me.mskName = New GXMask.GMask
		Me.lblName = New System.Windows.Forms.Label
		Me.fraComment.SuspendLayout()
		CType(Me.pctCustomerCap, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraAdress.SuspendLayout()
		CType(Me.mskAdress1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskAdress2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskAdress3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskPostCode, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskTown, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskName, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'fraComment
		'
		Me.fraComment.BackColor = System.Drawing.SystemColors.Control
		Me.fraComment.Controls.Add(Me.mskComment)
		Me.fraComment.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraComment.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraComment.Location = New System.Drawing.Point(6, 252)
		Me.fraComment.Name = "fraComment"
		Me.fraComment.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraComment.Size = New System.Drawing.Size(397, 64)
		Me.fraComment.TabIndex = 10
		Me.fraComment.TabStop = False
		Me.fraComment.Text = "Commentaire"
		'
		'mskComment
		'
		Me.mskComment.AcceptsReturn = True
		Me.mskComment.BackColor = System.Drawing.SystemColors.Window
		Me.mskComment.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.mskComment.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskComment.ForeColor = System.Drawing.SystemColors.WindowText
		Me.mskComment.Location = New System.Drawing.Point(9, 24)
		Me.mskComment.MaxLength = 64
		Me.mskComment.Multiline = True
		Me.mskComment.Name = "mskComment"
		Me.mskComment.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.mskComment.Size = New System.Drawing.Size(379, 25)
		Me.mskComment.TabIndex = 11
		'
		'pctCustomerCap
		'
		Me.pctCustomerCap.BackColor = System.Drawing.SystemColors.Control
		Me.pctCustomerCap.Cursor = System.Windows.Forms.Cursors.Default
		Me.pctCustomerCap.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.pctCustomerCap.ForeColor = System.Drawing.SystemColors.WindowText
		Me.pctCustomerCap.Image = CType(resources.GetObject("pctCustomerCap.Image"), System.Drawing.Image)
		Me.pctCustomerCap.Location = New System.Drawing.Point(371, 3)
		Me.pctCustomerCap.Name = "pctCustomerCap"
		Me.pctCustomerCap.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.pctCustomerCap.Size = New System.Drawing.Size(32, 32)
		Me.pctCustomerCap.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.pctCustomerCap.TabIndex = 14
		Me.pctCustomerCap.TabStop = False
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(323, 330)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 13
		Me.cmdCancel.Text = "&Annuler"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(237, 330)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(80, 27)
		Me.cmdOK.TabIndex = 12
		Me.cmdOK.Text = "&OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'fraAdress
		'
		Me.fraAdress.BackColor = System.Drawing.SystemColors.Control
		Me.fraAdress.Controls.Add(Me.mskAdress1)
		Me.fraAdress.Controls.Add(Me.mskAdress2)
		Me.fraAdress.Controls.Add(Me.mskAdress3)
		Me.fraAdress.Controls.Add(Me.mskPostCode)
		Me.fraAdress.Controls.Add(Me.mskTown)
		Me.fraAdress.Controls.Add(Me.lblTown)
		Me.fraAdress.Controls.Add(Me.lblPostCode)
		Me.fraAdress.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraAdress.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraAdress.Location = New System.Drawing.Point(6, 75)
		Me.fraAdress.Name = "fraAdress"
		Me.fraAdress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraAdress.Size = New System.Drawing.Size(397, 169)
		Me.fraAdress.TabIndex = 2
		Me.fraAdress.TabStop = False
		Me.fraAdress.Text = "Adresse"
		'
		'mskAdress1
		'
		Me.mskAdress1.BackColor = System.Drawing.SystemColors.Window
		Me.mskAdress1.BorderStyle = CType(1, Short)
		Me.mskAdress1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskAdress1.FontBold = False
		Me.mskAdress1.FontSize = CType(10, Short)
		Me.mskAdress1.GEnabled = True
		Me.mskAdress1.Location = New System.Drawing.Point(9, 24)
		Me.mskAdress1.Mask = Nothing
		Me.mskAdress1.MaxLength = CType(50, Short)
		Me.mskAdress1.Name = "mskAdress1"
		Me.mskAdress1.PasswordChar = Nothing
		Me.mskAdress1.PromptInclude = False
		Me.mskAdress1.Size = New System.Drawing.Size(379, 23)
		Me.mskAdress1.TabIndex = 3
		Me.mskAdress1.UpperLower = True
		'
		'mskAdress2
		'
		Me.mskAdress2.BackColor = System.Drawing.SystemColors.Window
		Me.mskAdress2.BorderStyle = CType(1, Short)
		Me.mskAdress2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskAdress2.FontBold = False
		Me.mskAdress2.FontSize = CType(10, Short)
		Me.mskAdress2.GEnabled = True
		Me.mskAdress2.Location = New System.Drawing.Point(9, 54)
		Me.mskAdress2.Mask = Nothing
		Me.mskAdress2.MaxLength = CType(50, Short)
		Me.mskAdress2.Name = "mskAdress2"
		Me.mskAdress2.PasswordChar = Nothing
		Me.mskAdress2.PromptInclude = False
		Me.mskAdress2.Size = New System.Drawing.Size(378, 23)
		Me.mskAdress2.TabIndex = 4
		Me.mskAdress2.UpperLower = True
		'
		'mskAdress3
		'
		Me.mskAdress3.BackColor = System.Drawing.SystemColors.Window
		Me.mskAdress3.BorderStyle = CType(1, Short)
		Me.mskAdress3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskAdress3.FontBold = False
		Me.mskAdress3.FontSize = CType(10, Short)
		Me.mskAdress3.GEnabled = True
		Me.mskAdress3.Location = New System.Drawing.Point(9, 84)
		Me.mskAdress3.Mask = Nothing
		Me.mskAdress3.MaxLength = CType(50, Short)
		Me.mskAdress3.Name = "mskAdress3"
		Me.mskAdress3.PasswordChar = Nothing
		Me.mskAdress3.PromptInclude = False
		Me.mskAdress3.Size = New System.Drawing.Size(379, 23)
		Me.mskAdress3.TabIndex = 5
		Me.mskAdress3.UpperLower = True
		'
		'mskPostCode
		'
		Me.mskPostCode.BackColor = System.Drawing.SystemColors.Window
		Me.mskPostCode.BorderStyle = CType(1, Short)
		Me.mskPostCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskPostCode.FontBold = False
		Me.mskPostCode.FontSize = CType(10, Short)
		Me.mskPostCode.GEnabled = True
		Me.mskPostCode.Location = New System.Drawing.Point(9, 135)
		Me.mskPostCode.Mask = Nothing
		Me.mskPostCode.MaxLength = CType(9, Short)
		Me.mskPostCode.Name = "mskPostCode"
		Me.mskPostCode.PasswordChar = Nothing
		Me.mskPostCode.PromptInclude = False
		Me.mskPostCode.Size = New System.Drawing.Size(105, 23)
		Me.mskPostCode.TabIndex = 8
		Me.mskPostCode.UpperLower = True
		'
		'mskTown
		'
		Me.mskTown.BackColor = System.Drawing.SystemColors.Window
		Me.mskTown.BorderStyle = CType(1, Short)
		Me.mskTown.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskTown.FontBold = False
		Me.mskTown.FontSize = CType(10, Short)
		Me.mskTown.GEnabled = True
		Me.mskTown.Location = New System.Drawing.Point(156, 135)
		Me.mskTown.Mask = Nothing
		Me.mskTown.MaxLength = CType(32, Short)
		Me.mskTown.Name = "mskTown"
		Me.mskTown.PasswordChar = Nothing
		Me.mskTown.PromptInclude = False
		Me.mskTown.Size = New System.Drawing.Size(230, 23)
		Me.mskTown.TabIndex = 9
		Me.mskTown.UpperLower = True
		'
		'lblTown
		'
		Me.lblTown.AutoSize = True
		Me.lblTown.BackColor = System.Drawing.SystemColors.Control
		Me.lblTown.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTown.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTown.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTown.Location = New System.Drawing.Point(156, 114)
		Me.lblTown.Name = "lblTown"
		Me.lblTown.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTown.Size = New System.Drawing.Size(41, 16)
		Me.lblTown.TabIndex = 7
		Me.lblTown.Text = "Ville :"
		'
		'lblPostCode
		'
		Me.lblPostCode.AutoSize = True
		Me.lblPostCode.BackColor = System.Drawing.SystemColors.Control
		Me.lblPostCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPostCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPostCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPostCode.Location = New System.Drawing.Point(12, 114)
		Me.lblPostCode.Name = "lblPostCode"
		Me.lblPostCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPostCode.Size = New System.Drawing.Size(84, 16)
		Me.lblPostCode.TabIndex = 6
		Me.lblPostCode.Text = "Code postal :"
		'
		'mskName
		'
		Me.mskName.BackColor = System.Drawing.SystemColors.Window
		Me.mskName.BorderStyle = CType(1, Short)
		Me.mskName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskName.FontBold = False
		Me.mskName.FontSize = CType(10, Short)
		Me.mskName.GEnabled = True
		Me.mskName.Location = New System.Drawing.Point(53, 39)
		Me.mskName.Mask = Nothing
		Me.mskName.MaxLength = CType(32, Short)
		Me.mskName.Name = "mskName"
		Me.mskName.PasswordChar = Nothing
		Me.mskName.PromptInclude = False
		Me.mskName.Size = New System.Drawing.Size(341, 23)
		Me.mskName.TabIndex = 1
		Me.mskName.UpperLower = True
		'
		'lblName
		'
		Me.lblName.AutoSize = True
		Me.lblName.BackColor = System.Drawing.SystemColors.Control
		Me.lblName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblName.Location = New System.Drawing.Point(6, 42)
		Me.lblName.Name = "lblName"
		Me.lblName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblName.Size = New System.Drawing.Size(43, 16)
		Me.lblName.TabIndex = 0
		Me.lblName.Text = "Nom :"
		'
		'frmCustomerCapture
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(411, 366)
		Me.Controls.Add(Me.fraComment)
		Me.Controls.Add(Me.pctCustomerCap)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.fraAdress)
		Me.Controls.Add(Me.mskName)
		Me.Controls.Add(Me.lblName)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmCustomerCapture"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Saisie des coordonées du client"
		Me.fraComment.ResumeLayout(False)
		Me.fraComment.PerformLayout()
		CType(Me.pctCustomerCap, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraAdress.ResumeLayout(False)
		Me.fraAdress.PerformLayout()
		CType(Me.mskAdress1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskAdress2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskAdress3, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskPostCode, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskTown, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskName, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Public WithEvents fraComment As System.Windows.Forms.GroupBox
    Public WithEvents mskComment As System.Windows.Forms.TextBox
    Public WithEvents pctCustomerCap As System.Windows.Forms.PictureBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents fraAdress As System.Windows.Forms.GroupBox
    Public WithEvents mskAdress1 As GXMask.GMask
    Public WithEvents mskAdress2 As GXMask.GMask
    Public WithEvents mskAdress3 As GXMask.GMask
    Public WithEvents mskPostCode As GXMask.GMask
    Public WithEvents mskTown As GXMask.GMask
    Public WithEvents lblTown As System.Windows.Forms.Label
    Public WithEvents lblPostCode As System.Windows.Forms.Label
    Public WithEvents mskName As GXMask.GMask
    Public WithEvents lblName As System.Windows.Forms.Label
#End Region
End Class
