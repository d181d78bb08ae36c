Partial Class frmSearchTicketNumber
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
	Public WithEvents CmdHelp As System.Windows.Forms.Button
	Public WithEvents CmdCancel As System.Windows.Forms.Button
	Public WithEvents CmdNext As System.Windows.Forms.Button
	Public WithEvents CmdSearch As System.Windows.Forms.Button
	Public WithEvents LblTicketNumber As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSearchTicketNumber))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.CmbValue = New System.Windows.Forms.ComboBox
		Me.CmdHelp = New System.Windows.Forms.Button
		Me.CmdCancel = New System.Windows.Forms.Button
		Me.CmdNext = New System.Windows.Forms.Button
		Me.CmdSearch = New System.Windows.Forms.Button
		Me.LblTicketNumber = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'CmbValue
		'
		Me.CmbValue.BackColor = System.Drawing.SystemColors.Window
		Me.CmbValue.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmbValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmbValue.ForeColor = System.Drawing.SystemColors.WindowText
		Me.CmbValue.Location = New System.Drawing.Point(146, 13)
		Me.CmbValue.Name = "CmbValue"
		Me.CmbValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmbValue.Size = New System.Drawing.Size(132, 24)
		Me.CmbValue.TabIndex = 1
		'
		'CmdHelp
		'
		Me.CmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.CmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdHelp.Location = New System.Drawing.Point(349, 56)
		Me.CmdHelp.Name = "CmdHelp"
		Me.CmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdHelp.Size = New System.Drawing.Size(89, 27)
		Me.CmdHelp.TabIndex = 5
		Me.CmdHelp.Text = "A&ide"
		Me.CmdHelp.UseVisualStyleBackColor = True
		'
		'CmdCancel
		'
		Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdCancel.Location = New System.Drawing.Point(254, 56)
		Me.CmdCancel.Name = "CmdCancel"
		Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdCancel.Size = New System.Drawing.Size(89, 27)
		Me.CmdCancel.TabIndex = 4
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
		Me.CmdNext.Location = New System.Drawing.Point(159, 56)
		Me.CmdNext.Name = "CmdNext"
		Me.CmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdNext.Size = New System.Drawing.Size(89, 27)
		Me.CmdNext.TabIndex = 3
		Me.CmdNext.Text = "&Suivant"
		Me.CmdNext.UseVisualStyleBackColor = True
		'
		'CmdSearch
		'
		Me.CmdSearch.BackColor = System.Drawing.SystemColors.Control
		Me.CmdSearch.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdSearch.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdSearch.Location = New System.Drawing.Point(64, 56)
		Me.CmdSearch.Name = "CmdSearch"
		Me.CmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdSearch.Size = New System.Drawing.Size(89, 27)
		Me.CmdSearch.TabIndex = 2
		Me.CmdSearch.Text = "&Rechercher"
		Me.CmdSearch.UseVisualStyleBackColor = True
		'
		'LblTicketNumber
		'
		Me.LblTicketNumber.AutoSize = True
		Me.LblTicketNumber.BackColor = System.Drawing.SystemColors.Control
		Me.LblTicketNumber.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblTicketNumber.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblTicketNumber.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LblTicketNumber.Location = New System.Drawing.Point(23, 16)
		Me.LblTicketNumber.Name = "LblTicketNumber"
		Me.LblTicketNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LblTicketNumber.Size = New System.Drawing.Size(111, 16)
		Me.LblTicketNumber.TabIndex = 0
		Me.LblTicketNumber.Text = "Numéro de Titre :"
		'
		'frmSearchTicketNumber
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.CmdCancel
		Me.ClientSize = New System.Drawing.Size(448, 93)
		Me.Controls.Add(Me.CmbValue)
		Me.Controls.Add(Me.CmdHelp)
		Me.Controls.Add(Me.CmdCancel)
		Me.Controls.Add(Me.CmdNext)
		Me.Controls.Add(Me.CmdSearch)
		Me.Controls.Add(Me.LblTicketNumber)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ForeColor = System.Drawing.Color.Black
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmSearchTicketNumber"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Recherche Numéro de titre"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
