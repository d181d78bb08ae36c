<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSearchVoucher
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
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
	Public WithEvents CmdHelp As System.Windows.Forms.Button
    Public WithEvents GComboMoreInfo As GXCombo.GCombo
	Public WithEvents CmdCancel As System.Windows.Forms.Button
	Public WithEvents CmdNext As System.Windows.Forms.Button
	Public WithEvents CmdSearch As System.Windows.Forms.Button
	Public WithEvents LblValue As System.Windows.Forms.Label
	Public WithEvents LblMoreInfo As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSearchVoucher))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmbValue = New System.Windows.Forms.ComboBox
        Me.CmdHelp = New System.Windows.Forms.Button
        Me.GComboMoreInfo = New GXCombo.GCombo
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.CmdNext = New System.Windows.Forms.Button
        Me.CmdSearch = New System.Windows.Forms.Button
        Me.LblValue = New System.Windows.Forms.Label
        Me.LblMoreInfo = New System.Windows.Forms.Label
        CType(Me.GComboMoreInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CmbValue
        '
        Me.CmbValue.BackColor = System.Drawing.SystemColors.Window
        Me.CmbValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbValue.Location = New System.Drawing.Point(248, 54)
        Me.CmbValue.Name = "CmbValue"
        Me.CmbValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbValue.Size = New System.Drawing.Size(201, 24)
        Me.CmbValue.TabIndex = 3
        '
        'CmdHelp
        '
        Me.CmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.CmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdHelp.Location = New System.Drawing.Point(360, 109)
        Me.CmdHelp.Name = "CmdHelp"
        Me.CmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdHelp.Size = New System.Drawing.Size(89, 27)
        Me.CmdHelp.TabIndex = 7
        Me.CmdHelp.Text = "A&ide"
        Me.CmdHelp.UseVisualStyleBackColor = True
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
        Me.GComboMoreInfo.Location = New System.Drawing.Point(248, 16)
        Me.GComboMoreInfo.Mask = Nothing
        Me.GComboMoreInfo.MaxLength = CType(5, Short)
        Me.GComboMoreInfo.Name = "GComboMoreInfo"
        Me.GComboMoreInfo.SelectedIndex = -1
        Me.GComboMoreInfo.Size = New System.Drawing.Size(201, 25)
        Me.GComboMoreInfo.SQL = Nothing
        Me.GComboMoreInfo.TabIndex = 1
        Me.GComboMoreInfo.Tabul = True
        Me.GComboMoreInfo.TextProportion = 0.16
        Me.GComboMoreInfo.UpperLower = False
        Me.GComboMoreInfo.VisibleText = True
        '
        'CmdCancel
        '
        Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdCancel.Location = New System.Drawing.Point(265, 109)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdCancel.Size = New System.Drawing.Size(89, 27)
        Me.CmdCancel.TabIndex = 6
        Me.CmdCancel.Text = "&Annuler"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'CmdNext
        '
        Me.CmdNext.BackColor = System.Drawing.SystemColors.Control
        Me.CmdNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdNext.Enabled = False
        Me.CmdNext.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdNext.Location = New System.Drawing.Point(170, 109)
        Me.CmdNext.Name = "CmdNext"
        Me.CmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdNext.Size = New System.Drawing.Size(89, 27)
        Me.CmdNext.TabIndex = 5
        Me.CmdNext.Text = "&Suivant"
        Me.CmdNext.UseVisualStyleBackColor = True
        '
        'CmdSearch
        '
        Me.CmdSearch.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdSearch.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSearch.Location = New System.Drawing.Point(75, 109)
        Me.CmdSearch.Name = "CmdSearch"
        Me.CmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdSearch.Size = New System.Drawing.Size(89, 27)
        Me.CmdSearch.TabIndex = 4
        Me.CmdSearch.Text = "&Rechercher"
        Me.CmdSearch.UseVisualStyleBackColor = True
        '
        'LblValue
        '
        Me.LblValue.BackColor = System.Drawing.SystemColors.Control
        Me.LblValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblValue.Location = New System.Drawing.Point(24, 58)
        Me.LblValue.Name = "LblValue"
        Me.LblValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblValue.Size = New System.Drawing.Size(201, 17)
        Me.LblValue.TabIndex = 2
        Me.LblValue.Text = "Valeur :"
        '
        'LblMoreInfo
        '
        Me.LblMoreInfo.BackColor = System.Drawing.SystemColors.Control
        Me.LblMoreInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblMoreInfo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMoreInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblMoreInfo.Location = New System.Drawing.Point(24, 20)
        Me.LblMoreInfo.Name = "LblMoreInfo"
        Me.LblMoreInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblMoreInfo.Size = New System.Drawing.Size(215, 17)
        Me.LblMoreInfo.TabIndex = 0
        Me.LblMoreInfo.Text = "Informations complémentaires :"
        '
        'frmSearchVoucher
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(459, 147)
        Me.Controls.Add(Me.CmbValue)
        Me.Controls.Add(Me.CmdHelp)
        Me.Controls.Add(Me.GComboMoreInfo)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdNext)
        Me.Controls.Add(Me.CmdSearch)
        Me.Controls.Add(Me.LblValue)
        Me.Controls.Add(Me.LblMoreInfo)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSearchVoucher"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Recherche Numéro de commande"
        CType(Me.GComboMoreInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
