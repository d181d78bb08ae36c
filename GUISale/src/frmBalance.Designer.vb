<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBalance
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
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

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBalance))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.CmdOk = New System.Windows.Forms.Button
		Me.Line1 = New System.Windows.Forms.Label
		Me.LblValueBalance = New System.Windows.Forms.Label
		Me.LblValueDifference = New System.Windows.Forms.Label
		Me.LblValuePayment = New System.Windows.Forms.Label
		Me.LblValueSale = New System.Windows.Forms.Label
		Me.LblBalance = New System.Windows.Forms.Label
		Me.LblDifference = New System.Windows.Forms.Label
		Me.LblSale = New System.Windows.Forms.Label
		Me.LblPayment = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.CmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.CmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdOk.Location = New System.Drawing.Point(259, 191)
		Me.CmdOk.Name = "CmdOk"
		Me.CmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdOk.Size = New System.Drawing.Size(80, 27)
		Me.CmdOk.TabIndex = 8
		Me.CmdOk.Text = "&OK"
		Me.CmdOk.UseVisualStyleBackColor = True
		Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Location = New System.Drawing.Point(184, 136)
		Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(128, 1)
		Me.Line1.TabIndex = 9
		Me.LblValueBalance.BackColor = System.Drawing.Color.Transparent
		Me.LblValueBalance.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblValueBalance.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblValueBalance.ForeColor = System.Drawing.Color.Red
        Me.LblValueBalance.Location = New System.Drawing.Point(184, 153)
		Me.LblValueBalance.Name = "LblValueBalance"
		Me.LblValueBalance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblValueBalance.Size = New System.Drawing.Size(129, 17)
		Me.LblValueBalance.TabIndex = 7
		Me.LblValueBalance.Text = "0"
		Me.LblValueBalance.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.LblValueDifference.BackColor = System.Drawing.Color.Transparent
		Me.LblValueDifference.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblValueDifference.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblValueDifference.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblValueDifference.Location = New System.Drawing.Point(184, 96)
		Me.LblValueDifference.Name = "LblValueDifference"
		Me.LblValueDifference.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblValueDifference.Size = New System.Drawing.Size(129, 17)
		Me.LblValueDifference.TabIndex = 5
		Me.LblValueDifference.Text = "0"
		Me.LblValueDifference.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.LblValuePayment.BackColor = System.Drawing.Color.Transparent
		Me.LblValuePayment.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblValuePayment.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblValuePayment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblValuePayment.Location = New System.Drawing.Point(184, 56)
		Me.LblValuePayment.Name = "LblValuePayment"
		Me.LblValuePayment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblValuePayment.Size = New System.Drawing.Size(129, 17)
		Me.LblValuePayment.TabIndex = 3
		Me.LblValuePayment.Text = "0"
		Me.LblValuePayment.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.LblValueSale.BackColor = System.Drawing.Color.Transparent
		Me.LblValueSale.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblValueSale.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblValueSale.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblValueSale.Location = New System.Drawing.Point(184, 16)
		Me.LblValueSale.Name = "LblValueSale"
		Me.LblValueSale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblValueSale.Size = New System.Drawing.Size(129, 17)
		Me.LblValueSale.TabIndex = 1
		Me.LblValueSale.Text = "0"
		Me.LblValueSale.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.LblBalance.BackColor = System.Drawing.Color.Transparent
		Me.LblBalance.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblBalance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblBalance.ForeColor = System.Drawing.Color.Red
        Me.LblBalance.Location = New System.Drawing.Point(24, 153)
		Me.LblBalance.Name = "LblBalance"
		Me.LblBalance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblBalance.Size = New System.Drawing.Size(145, 17)
		Me.LblBalance.TabIndex = 6
		Me.LblBalance.Text = "Balance :"
		Me.LblDifference.BackColor = System.Drawing.Color.Transparent
		Me.LblDifference.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblDifference.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblDifference.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblDifference.Location = New System.Drawing.Point(24, 96)
		Me.LblDifference.Name = "LblDifference"
		Me.LblDifference.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblDifference.Size = New System.Drawing.Size(145, 17)
		Me.LblDifference.TabIndex = 4
		Me.LblDifference.Text = "Total des écarts :"
		Me.LblSale.BackColor = System.Drawing.Color.Transparent
		Me.LblSale.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblSale.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblSale.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblSale.Location = New System.Drawing.Point(24, 16)
		Me.LblSale.Name = "LblSale"
		Me.LblSale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblSale.Size = New System.Drawing.Size(145, 17)
		Me.LblSale.TabIndex = 0
		Me.LblSale.Text = "Total des ventes : "
		Me.LblPayment.BackColor = System.Drawing.Color.Transparent
		Me.LblPayment.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblPayment.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblPayment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblPayment.Location = New System.Drawing.Point(24, 56)
		Me.LblPayment.Name = "LblPayment"
		Me.LblPayment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblPayment.Size = New System.Drawing.Size(145, 17)
		Me.LblPayment.TabIndex = 2
		Me.LblPayment.Text = "Total des réglements :"
		Me.AcceptButton = Me.CmdOk
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.CmdOk
        Me.ClientSize = New System.Drawing.Size(351, 227)
		Me.Controls.Add(Me.CmdOk)
		Me.Controls.Add(Me.Line1)
		Me.Controls.Add(Me.LblValueBalance)
		Me.Controls.Add(Me.LblValueDifference)
		Me.Controls.Add(Me.LblValuePayment)
		Me.Controls.Add(Me.LblValueSale)
		Me.Controls.Add(Me.LblBalance)
		Me.Controls.Add(Me.LblDifference)
		Me.Controls.Add(Me.LblSale)
		Me.Controls.Add(Me.LblPayment)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ForeColor = System.Drawing.Color.Black
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmBalance"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Balance"
        Me.ResumeLayout(False)

    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents CmdOk As System.Windows.Forms.Button
    Public WithEvents Line1 As System.Windows.Forms.Label
    Public WithEvents LblValueBalance As System.Windows.Forms.Label
    Public WithEvents LblValueDifference As System.Windows.Forms.Label
    Public WithEvents LblValuePayment As System.Windows.Forms.Label
    Public WithEvents LblValueSale As System.Windows.Forms.Label
    Public WithEvents LblBalance As System.Windows.Forms.Label
    Public WithEvents LblDifference As System.Windows.Forms.Label
    Public WithEvents LblSale As System.Windows.Forms.Label
    Public WithEvents LblPayment As System.Windows.Forms.Label
#End Region
End Class
