<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHistoryBook
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents cmdPrint As System.Windows.Forms.Button
	Public WithEvents cmdShow As System.Windows.Forms.Button
	Public WithEvents GNumFirstTrans As GXNumeric.GNumeric
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents GNumLastTrans As GXNumeric.GNumeric
	Public WithEvents lblLastTrans As System.Windows.Forms.Label
	Public WithEvents lblFirstTrans As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHistoryBook))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdPrint = New System.Windows.Forms.Button
		Me.cmdShow = New System.Windows.Forms.Button
		Me.GNumFirstTrans = New GXNumeric.GNumeric
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.GNumLastTrans = New GXNumeric.GNumeric
		Me.lblLastTrans = New System.Windows.Forms.Label
		Me.lblFirstTrans = New System.Windows.Forms.Label
		CType(Me.GNumFirstTrans, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GNumLastTrans, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cmdPrint
		'
		Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPrint.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
		Me.cmdPrint.Location = New System.Drawing.Point(85, 112)
		Me.cmdPrint.Name = "cmdPrint"
		Me.cmdPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPrint.Size = New System.Drawing.Size(49, 34)
		Me.cmdPrint.TabIndex = 5
		Me.cmdPrint.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdPrint.UseVisualStyleBackColor = True
		'
		'cmdShow
		'
		Me.cmdShow.BackColor = System.Drawing.SystemColors.Control
		Me.cmdShow.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdShow.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdShow.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdShow.Image = CType(resources.GetObject("cmdShow.Image"), System.Drawing.Image)
		Me.cmdShow.Location = New System.Drawing.Point(19, 112)
		Me.cmdShow.Name = "cmdShow"
		Me.cmdShow.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdShow.Size = New System.Drawing.Size(49, 34)
		Me.cmdShow.TabIndex = 4
		Me.cmdShow.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdShow.UseVisualStyleBackColor = True
		'
		'GNumFirstTrans
		'
		Me.GNumFirstTrans.BackColor = System.Drawing.SystemColors.Window
		Me.GNumFirstTrans.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GNumFirstTrans.FontSize = CType(10, Short)
		Me.GNumFirstTrans.GAllowEmpty = False
		Me.GNumFirstTrans.GEnabled = True
		Me.GNumFirstTrans.Location = New System.Drawing.Point(201, 21)
		Me.GNumFirstTrans.Name = "GNumFirstTrans"
		Me.GNumFirstTrans.Negative = False
		Me.GNumFirstTrans.Size = New System.Drawing.Size(123, 23)
		Me.GNumFirstTrans.TabIndex = 1
		Me.GNumFirstTrans.ViewFormat = ""
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(244, 119)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 6
		Me.cmdCancel.Text = "cmdCancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'GNumLastTrans
		'
		Me.GNumLastTrans.BackColor = System.Drawing.SystemColors.Window
		Me.GNumLastTrans.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GNumLastTrans.FontSize = CType(10, Short)
		Me.GNumLastTrans.GAllowEmpty = False
		Me.GNumLastTrans.GEnabled = True
		Me.GNumLastTrans.Location = New System.Drawing.Point(201, 61)
		Me.GNumLastTrans.Name = "GNumLastTrans"
		Me.GNumLastTrans.Negative = False
		Me.GNumLastTrans.Size = New System.Drawing.Size(123, 23)
		Me.GNumLastTrans.TabIndex = 3
		Me.GNumLastTrans.ViewFormat = ""
		'
		'lblLastTrans
		'
		Me.lblLastTrans.AutoSize = True
		Me.lblLastTrans.BackColor = System.Drawing.SystemColors.Control
		Me.lblLastTrans.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLastTrans.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLastTrans.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLastTrans.Location = New System.Drawing.Point(15, 64)
		Me.lblLastTrans.Name = "lblLastTrans"
		Me.lblLastTrans.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLastTrans.Size = New System.Drawing.Size(77, 16)
		Me.lblLastTrans.TabIndex = 2
		Me.lblLastTrans.Text = "lblLastTrans"
		'
		'lblFirstTrans
		'
		Me.lblFirstTrans.AutoSize = True
		Me.lblFirstTrans.BackColor = System.Drawing.SystemColors.Control
		Me.lblFirstTrans.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFirstTrans.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFirstTrans.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFirstTrans.Location = New System.Drawing.Point(16, 24)
		Me.lblFirstTrans.Name = "lblFirstTrans"
		Me.lblFirstTrans.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFirstTrans.Size = New System.Drawing.Size(79, 16)
		Me.lblFirstTrans.TabIndex = 0
		Me.lblFirstTrans.Text = "lblFirstTrans"
		'
		'frmHistoryBook
		'
		Me.AcceptButton = Me.cmdShow
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(336, 161)
		Me.Controls.Add(Me.cmdPrint)
		Me.Controls.Add(Me.cmdShow)
		Me.Controls.Add(Me.GNumFirstTrans)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.GNumLastTrans)
		Me.Controls.Add(Me.lblLastTrans)
		Me.Controls.Add(Me.lblFirstTrans)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 23)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmHistoryBook"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "frmHistoryBook"
		CType(Me.GNumFirstTrans, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GNumLastTrans, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region
End Class
