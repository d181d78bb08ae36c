<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmCancelTransaction
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCancelTransaction))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ChckSubstractSale = New System.Windows.Forms.CheckBox()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.chkCancelPayment = New System.Windows.Forms.CheckBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.lblConfirm = New System.Windows.Forms.Label()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ChckSubstractSale
        '
        Me.ChckSubstractSale.BackColor = System.Drawing.SystemColors.Control
        Me.ChckSubstractSale.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChckSubstractSale.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChckSubstractSale.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChckSubstractSale.Location = New System.Drawing.Point(40, 120)
        Me.ChckSubstractSale.Name = "ChckSubstractSale"
        Me.ChckSubstractSale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChckSubstractSale.Size = New System.Drawing.Size(281, 33)
        Me.ChckSubstractSale.TabIndex = 5
        Me.ChckSubstractSale.Text = "ChckSubstractSale"
        Me.ChckSubstractSale.UseVisualStyleBackColor = False
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Control
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(22, 26)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(32, 32)
        Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture1.TabIndex = 4
        Me.Picture1.TabStop = False
        '
        'chkCancelPayment
        '
        Me.chkCancelPayment.BackColor = System.Drawing.SystemColors.Control
        Me.chkCancelPayment.Checked = True
        Me.chkCancelPayment.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCancelPayment.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCancelPayment.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCancelPayment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCancelPayment.Location = New System.Drawing.Point(40, 74)
        Me.chkCancelPayment.Name = "chkCancelPayment"
        Me.chkCancelPayment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCancelPayment.Size = New System.Drawing.Size(273, 33)
        Me.chkCancelPayment.TabIndex = 3
        Me.chkCancelPayment.Text = "chkCancelPayment"
        Me.chkCancelPayment.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(274, 174)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(188, 174)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(80, 27)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'lblConfirm
        '
        Me.lblConfirm.BackColor = System.Drawing.SystemColors.Control
        Me.lblConfirm.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblConfirm.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConfirm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblConfirm.Location = New System.Drawing.Point(70, 26)
        Me.lblConfirm.Name = "lblConfirm"
        Me.lblConfirm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblConfirm.Size = New System.Drawing.Size(285, 33)
        Me.lblConfirm.TabIndex = 2
        Me.lblConfirm.Text = "lblConfirm"
        '
        'frmCancelTransaction
        '
        Me.AcceptButton = Me.cmdOk
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(366, 213)
        Me.Controls.Add(Me.ChckSubstractSale)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.chkCancelPayment)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.lblConfirm)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCancelTransaction"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "frmCancelTransaction"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
    Dim components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ChckSubstractSale As System.Windows.Forms.CheckBox
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents chkCancelPayment As System.Windows.Forms.CheckBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents lblConfirm As System.Windows.Forms.Label
#End Region 
End Class
