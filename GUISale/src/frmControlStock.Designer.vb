Partial Class frmControlStock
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
	Private components As System.ComponentModel.IContainer
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmControlStock))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.txtDisplay = New System.Windows.Forms.TextBox
		Me.cmdIgnore = New System.Windows.Forms.Button
		Me.cmdModify = New System.Windows.Forms.Button
		Me.SuspendLayout()
		Me.txtDisplay.AcceptsReturn = True
		Me.txtDisplay.BackColor = System.Drawing.SystemColors.Window
		Me.txtDisplay.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDisplay.Font = New System.Drawing.Font("Courier New", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDisplay.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDisplay.Location = New System.Drawing.Point(8, 8)
		Me.txtDisplay.MaxLength = 0
		Me.txtDisplay.Multiline = True
		Me.txtDisplay.Name = "txtDisplay"
		Me.txtDisplay.ReadOnly = True
		Me.txtDisplay.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDisplay.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtDisplay.Size = New System.Drawing.Size(753, 169)
		Me.txtDisplay.TabIndex = 2
		Me.cmdIgnore.BackColor = System.Drawing.SystemColors.Control
		Me.cmdIgnore.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdIgnore.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdIgnore.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdIgnore.Location = New System.Drawing.Point(297, 192)
		Me.cmdIgnore.Name = "cmdIgnore"
		Me.cmdIgnore.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdIgnore.Size = New System.Drawing.Size(229, 27)
		Me.cmdIgnore.TabIndex = 0
		Me.cmdIgnore.Text = "&Ignore"
		Me.cmdIgnore.UseVisualStyleBackColor = True
		Me.cmdModify.BackColor = System.Drawing.SystemColors.Control
		Me.cmdModify.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdModify.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdModify.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdModify.Location = New System.Drawing.Point(532, 192)
		Me.cmdModify.Name = "cmdModify"
		Me.cmdModify.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdModify.Size = New System.Drawing.Size(229, 27)
		Me.cmdModify.TabIndex = 1
		Me.cmdModify.Text = "&Modify Conso"
		Me.cmdModify.UseVisualStyleBackColor = True
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(768, 228)
		Me.Controls.Add(txtDisplay)
		Me.Controls.Add(cmdIgnore)
		Me.Controls.Add(cmdModify)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmControlStock"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Controle Stock"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents txtDisplay As System.Windows.Forms.TextBox
	Public WithEvents cmdIgnore As System.Windows.Forms.Button
	Public WithEvents cmdModify As System.Windows.Forms.Button
#End Region
End Class
