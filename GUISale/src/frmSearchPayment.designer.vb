Partial Class frmSearchPayment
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
    Public WithEvents CmbValue As System.Windows.Forms.ComboBox
    Public WithEvents GComboMoreInfo As GXCombo.GCombo
    Public WithEvents LblMoreInfo As System.Windows.Forms.Label
    Public WithEvents LblValue As System.Windows.Forms.Label
    Public WithEvents frameMoreInfo As System.Windows.Forms.GroupBox
    Public WithEvents GComboPayment As GXCombo.GCombo
    Public WithEvents CmdSearch As System.Windows.Forms.Button
    Public WithEvents CmdNext As System.Windows.Forms.Button
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdHelp As System.Windows.Forms.Button
    Public WithEvents GnumAmount As GXNumeric.GNumeric
    Public WithEvents lblAmount As System.Windows.Forms.Label
    Public WithEvents lblPayment As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSearchPayment))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.frameMoreInfo = New System.Windows.Forms.GroupBox
        Me.CmbValue = New System.Windows.Forms.ComboBox
        Me.GComboMoreInfo = New GXCombo.GCombo
        Me.LblMoreInfo = New System.Windows.Forms.Label
        Me.LblValue = New System.Windows.Forms.Label
        Me.GComboPayment = New GXCombo.GCombo
        Me.CmdSearch = New System.Windows.Forms.Button
        Me.CmdNext = New System.Windows.Forms.Button
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.CmdHelp = New System.Windows.Forms.Button
        Me.GnumAmount = New GXNumeric.GNumeric
        Me.lblAmount = New System.Windows.Forms.Label
        Me.lblPayment = New System.Windows.Forms.Label
        Me.frameMoreInfo.SuspendLayout()
        CType(Me.GComboMoreInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboPayment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GnumAmount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'frameMoreInfo
        '
        Me.frameMoreInfo.BackColor = System.Drawing.SystemColors.Control
        Me.frameMoreInfo.Controls.Add(Me.CmbValue)
        Me.frameMoreInfo.Controls.Add(Me.GComboMoreInfo)
        Me.frameMoreInfo.Controls.Add(Me.LblMoreInfo)
        Me.frameMoreInfo.Controls.Add(Me.LblValue)
        Me.frameMoreInfo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameMoreInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameMoreInfo.Location = New System.Drawing.Point(8, 94)
        Me.frameMoreInfo.Name = "frameMoreInfo"
        Me.frameMoreInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameMoreInfo.Size = New System.Drawing.Size(472, 115)
        Me.frameMoreInfo.TabIndex = 4
        Me.frameMoreInfo.TabStop = False
        Me.frameMoreInfo.Text = "Information complémentaire"
        '
        'CmbValue
        '
        Me.CmbValue.BackColor = System.Drawing.SystemColors.Window
        Me.CmbValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbValue.Location = New System.Drawing.Point(108, 74)
        Me.CmbValue.Name = "CmbValue"
        Me.CmbValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbValue.Size = New System.Drawing.Size(356, 24)
        Me.CmbValue.TabIndex = 8
        '
        'GComboMoreInfo
        '
        Me.GComboMoreInfo.BackColor = System.Drawing.SystemColors.Window
        Me.GComboMoreInfo.BoundColumn = Nothing
        Me.GComboMoreInfo.BoundText = ""
        Me.GComboMoreInfo.DSN = Nothing
        Me.GComboMoreInfo.FontSize = CType(10, Short)
        Me.GComboMoreInfo.GEnabled = True
        Me.GComboMoreInfo.ListField = Nothing
        Me.GComboMoreInfo.Location = New System.Drawing.Point(108, 32)
        Me.GComboMoreInfo.Mask = Nothing
        Me.GComboMoreInfo.MaxLength = CType(5, Short)
        Me.GComboMoreInfo.Name = "GComboMoreInfo"
        Me.GComboMoreInfo.SelectedIndex = -1
        Me.GComboMoreInfo.Size = New System.Drawing.Size(356, 25)
        Me.GComboMoreInfo.SQL = Nothing
        Me.GComboMoreInfo.TabIndex = 6
        Me.GComboMoreInfo.Tabul = True
        Me.GComboMoreInfo.TextProportion = 0.25
        Me.GComboMoreInfo.UpperLower = False
        Me.GComboMoreInfo.VisibleText = True
        '
        'LblMoreInfo
        '
        Me.LblMoreInfo.AutoSize = True
        Me.LblMoreInfo.BackColor = System.Drawing.SystemColors.Control
        Me.LblMoreInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblMoreInfo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMoreInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblMoreInfo.Location = New System.Drawing.Point(13, 35)
        Me.LblMoreInfo.Name = "LblMoreInfo"
        Me.LblMoreInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblMoreInfo.Size = New System.Drawing.Size(83, 16)
        Me.LblMoreInfo.TabIndex = 5
        Me.LblMoreInfo.Text = "Information :"
        '
        'LblValue
        '
        Me.LblValue.AutoSize = True
        Me.LblValue.BackColor = System.Drawing.SystemColors.Control
        Me.LblValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblValue.Location = New System.Drawing.Point(13, 75)
        Me.LblValue.Name = "LblValue"
        Me.LblValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblValue.Size = New System.Drawing.Size(54, 16)
        Me.LblValue.TabIndex = 7
        Me.LblValue.Text = "Valeur :"
        '
        'GComboPayment
        '
        Me.GComboPayment.BackColor = System.Drawing.SystemColors.Window
        Me.GComboPayment.BoundColumn = Nothing
        Me.GComboPayment.BoundText = ""
        Me.GComboPayment.DSN = Nothing
        Me.GComboPayment.FontSize = CType(10, Short)
        Me.GComboPayment.GEnabled = True
        Me.GComboPayment.ListField = Nothing
        Me.GComboPayment.Location = New System.Drawing.Point(160, 16)
        Me.GComboPayment.Mask = Nothing
        Me.GComboPayment.MaxLength = CType(5, Short)
        Me.GComboPayment.Name = "GComboPayment"
        Me.GComboPayment.SelectedIndex = -1
        Me.GComboPayment.Size = New System.Drawing.Size(320, 25)
        Me.GComboPayment.SQL = Nothing
        Me.GComboPayment.TabIndex = 1
        Me.GComboPayment.Tabul = True
        Me.GComboPayment.TextProportion = 0.16
        Me.GComboPayment.UpperLower = False
        Me.GComboPayment.VisibleText = True
        '
        'CmdSearch
        '
        Me.CmdSearch.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdSearch.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSearch.Location = New System.Drawing.Point(106, 230)
        Me.CmdSearch.Name = "CmdSearch"
        Me.CmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdSearch.Size = New System.Drawing.Size(89, 27)
        Me.CmdSearch.TabIndex = 9
        Me.CmdSearch.Text = "&Rechercher"
        Me.CmdSearch.UseVisualStyleBackColor = True
        '
        'CmdNext
        '
        Me.CmdNext.BackColor = System.Drawing.SystemColors.Control
        Me.CmdNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdNext.Enabled = False
        Me.CmdNext.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdNext.Location = New System.Drawing.Point(201, 230)
        Me.CmdNext.Name = "CmdNext"
        Me.CmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdNext.Size = New System.Drawing.Size(89, 27)
        Me.CmdNext.TabIndex = 10
        Me.CmdNext.Text = "&Suivant"
        Me.CmdNext.UseVisualStyleBackColor = True
        '
        'CmdCancel
        '
        Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdCancel.Location = New System.Drawing.Point(296, 230)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdCancel.Size = New System.Drawing.Size(89, 27)
        Me.CmdCancel.TabIndex = 11
        Me.CmdCancel.Text = "&Annuler"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'CmdHelp
        '
        Me.CmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.CmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdHelp.Location = New System.Drawing.Point(391, 230)
        Me.CmdHelp.Name = "CmdHelp"
        Me.CmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdHelp.Size = New System.Drawing.Size(89, 27)
        Me.CmdHelp.TabIndex = 12
        Me.CmdHelp.Text = "A&ide"
        Me.CmdHelp.UseVisualStyleBackColor = True
        '
        'GnumAmount
        '
        Me.GnumAmount.BackColor = System.Drawing.SystemColors.Window
        Me.GnumAmount.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GnumAmount.FontSize = CType(10, Short)
        Me.GnumAmount.GAllowEmpty = True
        Me.GnumAmount.GEnabled = True
        Me.GnumAmount.Location = New System.Drawing.Point(160, 50)
        Me.GnumAmount.Name = "GnumAmount"
        Me.GnumAmount.Negative = True
        Me.GnumAmount.Size = New System.Drawing.Size(139, 23)
        Me.GnumAmount.TabIndex = 3
        Me.GnumAmount.ViewFormat = ""
        '
        'lblAmount
        '
        Me.lblAmount.BackColor = System.Drawing.SystemColors.Control
        Me.lblAmount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAmount.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAmount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAmount.Location = New System.Drawing.Point(18, 54)
        Me.lblAmount.Name = "lblAmount"
        Me.lblAmount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAmount.Size = New System.Drawing.Size(109, 16)
        Me.lblAmount.TabIndex = 2
        Me.lblAmount.Text = "lblAmount :"
        '
        'lblPayment
        '
        Me.lblPayment.BackColor = System.Drawing.SystemColors.Control
        Me.lblPayment.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPayment.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPayment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPayment.Location = New System.Drawing.Point(18, 20)
        Me.lblPayment.Name = "lblPayment"
        Me.lblPayment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPayment.Size = New System.Drawing.Size(136, 17)
        Me.lblPayment.TabIndex = 0
        Me.lblPayment.Text = "Mode de règlement :"
        '
        'frmSearchPayment
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(490, 269)
        Me.Controls.Add(Me.frameMoreInfo)
        Me.Controls.Add(Me.GComboPayment)
        Me.Controls.Add(Me.CmdSearch)
        Me.Controls.Add(Me.CmdNext)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdHelp)
        Me.Controls.Add(Me.GnumAmount)
        Me.Controls.Add(Me.lblAmount)
        Me.Controls.Add(Me.lblPayment)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSearchPayment"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSearchPayment"
        Me.frameMoreInfo.ResumeLayout(False)
        Me.frameMoreInfo.PerformLayout()
        CType(Me.GComboMoreInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboPayment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GnumAmount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
