<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConnect
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub

	'UPGRADE_NOTE: Required by the Windows Form Designer. Do not modify it using the Visual Basic IDE. Use the Windows Form Designer instead.
	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConnect))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GComboCompany = New GXCombo.GCombo
        Me.fraUser = New System.Windows.Forms.GroupBox
        Me.mskUserCode = New GXMask.GMask
        Me.mskPassword = New GXMask.GMask
        Me.lblUserCode = New System.Windows.Forms.Label
        Me.lblPassword = New System.Windows.Forms.Label
        Me.fraCashdeskModel = New System.Windows.Forms.GroupBox
        Me.mskPassSalePoint = New GXMask.GMask
        Me.GComboCashDeskModel = New GXCombo.GCombo
        Me.lblCashDeskModelCode = New System.Windows.Forms.Label
        Me.lblPassSalePoint = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lblCompany = New System.Windows.Forms.Label
        CType(Me.GComboCompany, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraUser.SuspendLayout()
        CType(Me.mskUserCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraCashdeskModel.SuspendLayout()
        CType(Me.mskPassSalePoint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboCashDeskModel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GComboCompany
        '
        Me.GComboCompany.BackColor = System.Drawing.SystemColors.Window
        Me.GComboCompany.BoundColumn = Nothing
        Me.GComboCompany.BoundText = ""
        Me.GComboCompany.DSN = Nothing
        Me.GComboCompany.FontSize = CType(10, Short)
        Me.GComboCompany.GEnabled = True
        Me.GComboCompany.ListField = Nothing
        Me.GComboCompany.Location = New System.Drawing.Point(120, 11)
        Me.GComboCompany.Mask = Nothing
        Me.GComboCompany.MaxLength = CType(0, Short)
        Me.GComboCompany.Name = "GComboCompany"
        Me.GComboCompany.SelectedIndex = -1
        Me.GComboCompany.Size = New System.Drawing.Size(305, 28)
        Me.GComboCompany.SQL = Nothing
        Me.GComboCompany.TabIndex = 1
        Me.GComboCompany.Tabul = False
        Me.GComboCompany.TextProportion = 0.3
        Me.GComboCompany.UpperLower = False
        Me.GComboCompany.VisibleText = True
        '
        'fraUser
        '
        Me.fraUser.BackColor = System.Drawing.SystemColors.Control
        Me.fraUser.Controls.Add(Me.mskUserCode)
        Me.fraUser.Controls.Add(Me.mskPassword)
        Me.fraUser.Controls.Add(Me.lblUserCode)
        Me.fraUser.Controls.Add(Me.lblPassword)
        Me.fraUser.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraUser.Location = New System.Drawing.Point(11, 156)
        Me.fraUser.Name = "fraUser"
        Me.fraUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraUser.Size = New System.Drawing.Size(423, 94)
        Me.fraUser.TabIndex = 7
        Me.fraUser.TabStop = False
        Me.fraUser.Text = "Utilisateur"
        '
        'mskUserCode
        '
        Me.mskUserCode.BackColor = System.Drawing.SystemColors.Window
        Me.mskUserCode.BorderStyle = CType(1, Short)
        Me.mskUserCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskUserCode.FontBold = False
        Me.mskUserCode.FontSize = CType(10, Short)
        Me.mskUserCode.GEnabled = True
        Me.mskUserCode.Location = New System.Drawing.Point(108, 20)
        Me.mskUserCode.Mask = Nothing
        Me.mskUserCode.MaxLength = CType(5, Short)
        Me.mskUserCode.Name = "mskUserCode"
        Me.mskUserCode.PasswordChar = ""
        Me.mskUserCode.PromptInclude = False
        Me.mskUserCode.Size = New System.Drawing.Size(306, 23)
        Me.mskUserCode.TabIndex = 9
        Me.mskUserCode.UpperLower = False
        '
        'mskPassword
        '
        Me.mskPassword.BackColor = System.Drawing.SystemColors.Window
        Me.mskPassword.BorderStyle = CType(1, Short)
        Me.mskPassword.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskPassword.FontBold = False
        Me.mskPassword.FontSize = CType(10, Short)
        Me.mskPassword.GEnabled = True
        Me.mskPassword.Location = New System.Drawing.Point(108, 53)
        Me.mskPassword.Mask = Nothing
        Me.mskPassword.MaxLength = CType(10, Short)
        Me.mskPassword.Name = "mskPassword"
        Me.mskPassword.PasswordChar = "*"
        Me.mskPassword.PromptInclude = False
        Me.mskPassword.Size = New System.Drawing.Size(306, 23)
        Me.mskPassword.TabIndex = 11
        Me.mskPassword.UpperLower = True
        '
        'lblUserCode
        '
        Me.lblUserCode.AutoSize = True
        Me.lblUserCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblUserCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUserCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUserCode.Location = New System.Drawing.Point(14, 24)
        Me.lblUserCode.Name = "lblUserCode"
        Me.lblUserCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUserCode.Size = New System.Drawing.Size(46, 16)
        Me.lblUserCode.TabIndex = 8
        Me.lblUserCode.Text = "&Code :"
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.BackColor = System.Drawing.SystemColors.Control
        Me.lblPassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPassword.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPassword.Location = New System.Drawing.Point(14, 58)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPassword.Size = New System.Drawing.Size(93, 16)
        Me.lblPassword.TabIndex = 10
        Me.lblPassword.Text = "&Mot de passe :"
        '
        'fraCashdeskModel
        '
        Me.fraCashdeskModel.BackColor = System.Drawing.SystemColors.Control
        Me.fraCashdeskModel.Controls.Add(Me.mskPassSalePoint)
        Me.fraCashdeskModel.Controls.Add(Me.GComboCashDeskModel)
        Me.fraCashdeskModel.Controls.Add(Me.lblCashDeskModelCode)
        Me.fraCashdeskModel.Controls.Add(Me.lblPassSalePoint)
        Me.fraCashdeskModel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCashdeskModel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCashdeskModel.Location = New System.Drawing.Point(12, 49)
        Me.fraCashdeskModel.Name = "fraCashdeskModel"
        Me.fraCashdeskModel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCashdeskModel.Size = New System.Drawing.Size(423, 94)
        Me.fraCashdeskModel.TabIndex = 2
        Me.fraCashdeskModel.TabStop = False
        Me.fraCashdeskModel.Text = "Point de vente"
        '
        'mskPassSalePoint
        '
        Me.mskPassSalePoint.BackColor = System.Drawing.SystemColors.Window
        Me.mskPassSalePoint.BorderStyle = CType(1, Short)
        Me.mskPassSalePoint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskPassSalePoint.FontBold = False
        Me.mskPassSalePoint.FontSize = CType(10, Short)
        Me.mskPassSalePoint.GEnabled = True
        Me.mskPassSalePoint.Location = New System.Drawing.Point(108, 53)
        Me.mskPassSalePoint.Mask = Nothing
        Me.mskPassSalePoint.MaxLength = CType(10, Short)
        Me.mskPassSalePoint.Name = "mskPassSalePoint"
        Me.mskPassSalePoint.PasswordChar = "*"
        Me.mskPassSalePoint.PromptInclude = False
        Me.mskPassSalePoint.Size = New System.Drawing.Size(305, 23)
        Me.mskPassSalePoint.TabIndex = 6
        Me.mskPassSalePoint.UpperLower = True
        '
        'GComboCashDeskModel
        '
        Me.GComboCashDeskModel.BackColor = System.Drawing.SystemColors.Window
        Me.GComboCashDeskModel.BoundColumn = Nothing
        Me.GComboCashDeskModel.BoundText = ""
        Me.GComboCashDeskModel.DSN = Nothing
        Me.GComboCashDeskModel.FontSize = CType(10, Short)
        Me.GComboCashDeskModel.GEnabled = True
        Me.GComboCashDeskModel.ListField = Nothing
        Me.GComboCashDeskModel.Location = New System.Drawing.Point(108, 15)
        Me.GComboCashDeskModel.Mask = Nothing
        Me.GComboCashDeskModel.MaxLength = CType(5, Short)
        Me.GComboCashDeskModel.Name = "GComboCashDeskModel"
        Me.GComboCashDeskModel.SelectedIndex = -1
        Me.GComboCashDeskModel.Size = New System.Drawing.Size(305, 28)
        Me.GComboCashDeskModel.SQL = Nothing
        Me.GComboCashDeskModel.TabIndex = 4
        Me.GComboCashDeskModel.Tabul = False
        Me.GComboCashDeskModel.TextProportion = 0.3
        Me.GComboCashDeskModel.UpperLower = False
        Me.GComboCashDeskModel.VisibleText = True
        '
        'lblCashDeskModelCode
        '
        Me.lblCashDeskModelCode.AutoSize = True
        Me.lblCashDeskModelCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCashDeskModelCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCashDeskModelCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCashDeskModelCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCashDeskModelCode.Location = New System.Drawing.Point(14, 21)
        Me.lblCashDeskModelCode.Name = "lblCashDeskModelCode"
        Me.lblCashDeskModelCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCashDeskModelCode.Size = New System.Drawing.Size(46, 16)
        Me.lblCashDeskModelCode.TabIndex = 3
        Me.lblCashDeskModelCode.Text = "&Code :"
        '
        'lblPassSalePoint
        '
        Me.lblPassSalePoint.AutoSize = True
        Me.lblPassSalePoint.BackColor = System.Drawing.SystemColors.Control
        Me.lblPassSalePoint.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPassSalePoint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassSalePoint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPassSalePoint.Location = New System.Drawing.Point(15, 58)
        Me.lblPassSalePoint.Name = "lblPassSalePoint"
        Me.lblPassSalePoint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPassSalePoint.Size = New System.Drawing.Size(93, 16)
        Me.lblPassSalePoint.TabIndex = 5
        Me.lblPassSalePoint.Text = "&Mot de passe :"
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(354, 261)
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
        Me.cmdOK.Location = New System.Drawing.Point(268, 261)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 12
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'lblCompany
        '
        Me.lblCompany.AutoSize = True
        Me.lblCompany.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompany.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompany.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompany.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompany.Location = New System.Drawing.Point(26, 17)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompany.Size = New System.Drawing.Size(72, 16)
        Me.lblCompany.TabIndex = 0
        Me.lblCompany.Text = "&Exploitant :"
        '
        'frmConnect
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(442, 295)
        Me.Controls.Add(Me.GComboCompany)
        Me.Controls.Add(Me.fraUser)
        Me.Controls.Add(Me.fraCashdeskModel)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblCompany)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 27)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConnect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Connexion"
        CType(Me.GComboCompany, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraUser.ResumeLayout(False)
        Me.fraUser.PerformLayout()
        CType(Me.mskUserCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskPassword, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraCashdeskModel.ResumeLayout(False)
        Me.fraCashdeskModel.PerformLayout()
        CType(Me.mskPassSalePoint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboCashDeskModel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents GComboCompany As GXCombo.GCombo
    Public WithEvents mskUserCode As GXMask.GMask
    Public WithEvents mskPassword As GXMask.GMask
    Public WithEvents lblUserCode As System.Windows.Forms.Label
    Public WithEvents lblPassword As System.Windows.Forms.Label
    Public WithEvents fraUser As System.Windows.Forms.GroupBox
    Public WithEvents mskPassSalePoint As GXMask.GMask
    Public WithEvents GComboCashDeskModel As GXCombo.GCombo
    Public WithEvents lblCashDeskModelCode As System.Windows.Forms.Label
    Public WithEvents lblPassSalePoint As System.Windows.Forms.Label
    Public WithEvents fraCashdeskModel As System.Windows.Forms.GroupBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents lblCompany As System.Windows.Forms.Label
#End Region
End Class
