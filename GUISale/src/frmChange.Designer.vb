<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChange
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChange))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOk = New System.Windows.Forms.Button
		Me.GMaskVoucher = New GXMask.GMask
		Me.GComboPG = New GXCombo.GCombo
		Me.GComboCC = New GXCombo.GCombo
		Me.lblNewCC = New System.Windows.Forms.Label
		Me.lblNewPG = New System.Windows.Forms.Label
		Me.lblNewVoucher = New System.Windows.Forms.Label
		CType(Me.GMaskVoucher, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GComboPG, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GComboCC, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(416, 122)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 7
		Me.cmdCancel.Text = "Annuler"
		Me.cmdCancel.UseVisualStyleBackColor = True
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Location = New System.Drawing.Point(330, 122)
		Me.cmdOk.Name = "cmdOk"
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.Size = New System.Drawing.Size(80, 27)
		Me.cmdOk.TabIndex = 6
		Me.cmdOk.Text = "OK"
		Me.cmdOk.UseVisualStyleBackColor = True
		GMaskVoucher.BackColor = System.Drawing.SystemColors.Window
		GMaskVoucher.BorderStyle = 1
		GMaskVoucher.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		GMaskVoucher.FontBold = False
		GMaskVoucher.FontSize = 10
		GMaskVoucher.GEnabled = True
		GMaskVoucher.Location = New System.Drawing.Point(170, 42)
		GMaskVoucher.Mask = Nothing
		GMaskVoucher.MaxLength = 32
		GMaskVoucher.Name = "GMaskVoucher"
		GMaskVoucher.PasswordChar = ""
		GMaskVoucher.PromptInclude = False
		GMaskVoucher.Size = New System.Drawing.Size(326, 23)
		GMaskVoucher.TabIndex = 3
		GMaskVoucher.UpperLower = True
		GComboPG.BackColor = System.Drawing.SystemColors.Window
		GComboPG.BoundColumn = Nothing
		GComboPG.BoundText = ""
		GComboPG.DSN = Nothing
		GComboPG.FontSize = 10
		GComboPG.GEnabled = True
		GComboPG.ListField = Nothing
		GComboPG.Location = New System.Drawing.Point(170, 76)
		GComboPG.Mask = Nothing
		GComboPG.MaxLength = 0
		GComboPG.Name = "GComboPG"
		GComboPG.SelectedIndex = - 1
		GComboPG.Size = New System.Drawing.Size(327, 28)
		GComboPG.SQL = Nothing
		GComboPG.TabIndex = 5
		GComboPG.Tabul = True
		GComboPG.TextProportion = 0.2
		GComboPG.UpperLower = False
		GComboPG.VisibleText = True
		GComboCC.BackColor = System.Drawing.SystemColors.Window
		GComboCC.BoundColumn = Nothing
		GComboCC.BoundText = ""
		GComboCC.DSN = Nothing
		GComboCC.FontSize = 10
		GComboCC.GEnabled = True
		GComboCC.ListField = Nothing
		GComboCC.Location = New System.Drawing.Point(170, 9)
		GComboCC.Mask = Nothing
		GComboCC.MaxLength = 0
		GComboCC.Name = "GComboCC"
		GComboCC.SelectedIndex = - 1
		GComboCC.Size = New System.Drawing.Size(326, 27)
		GComboCC.SQL = Nothing
		GComboCC.TabIndex = 1
		GComboCC.Tabul = True
		GComboCC.TextProportion = 0.2
		GComboCC.UpperLower = False
		GComboCC.VisibleText = True
		Me.lblNewCC.AutoSize = True
		Me.lblNewCC.BackColor = System.Drawing.SystemColors.Control
		Me.lblNewCC.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNewCC.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNewCC.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNewCC.Location = New System.Drawing.Point(18, 18)
		Me.lblNewCC.Name = "lblNewCC"
		Me.lblNewCC.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNewCC.Size = New System.Drawing.Size(113, 16)
		Me.lblNewCC.TabIndex = 0
		Me.lblNewCC.Text = "Client en compte :"
		Me.lblNewPG.AutoSize = True
		Me.lblNewPG.BackColor = System.Drawing.SystemColors.Control
		Me.lblNewPG.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNewPG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNewPG.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNewPG.Location = New System.Drawing.Point(18, 85)
		Me.lblNewPG.Name = "lblNewPG"
		Me.lblNewPG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNewPG.Size = New System.Drawing.Size(107, 16)
		Me.lblNewPG.TabIndex = 4
		Me.lblNewPG.Text = "Groupe tarifaire :"
		Me.lblNewVoucher.AutoSize = True
		Me.lblNewVoucher.BackColor = System.Drawing.SystemColors.Control
		Me.lblNewVoucher.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNewVoucher.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNewVoucher.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNewVoucher.Location = New System.Drawing.Point(18, 47)
		Me.lblNewVoucher.Name = "lblNewVoucher"
		Me.lblNewVoucher.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNewVoucher.Size = New System.Drawing.Size(116, 16)
		Me.lblNewVoucher.TabIndex = 2
		Me.lblNewVoucher.Text = "N° de commande :"
		Me.AcceptButton = Me.cmdOk
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(509, 159)
		Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.GMaskVoucher)
        Me.Controls.Add(Me.GComboPG)
        Me.Controls.Add(Me.GComboCC)
        Me.Controls.Add(Me.lblNewCC)
        Me.Controls.Add(Me.lblNewPG)
        Me.Controls.Add(Me.lblNewVoucher)
        Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmChange"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Basculement client en compte"
		CType(Me.GMaskVoucher, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GComboPG, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GComboCC, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents GMaskVoucher As GXMask.GMask
    Public WithEvents GComboPG As GXCombo.GCombo
    Public WithEvents GComboCC As GXCombo.GCombo
    Public WithEvents lblNewCC As System.Windows.Forms.Label
    Public WithEvents lblNewPG As System.Windows.Forms.Label
    Public WithEvents lblNewVoucher As System.Windows.Forms.Label
#End Region
End Class
