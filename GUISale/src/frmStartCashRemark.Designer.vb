<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmStartCashRemark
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
	Public WithEvents CmndOK As System.Windows.Forms.Button
	Public WithEvents TxtRemark As System.Windows.Forms.TextBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStartCashRemark))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmndOK = New System.Windows.Forms.Button
        Me.TxtRemark = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'CmndOK
        '
        Me.CmndOK.BackColor = System.Drawing.SystemColors.Control
        Me.CmndOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmndOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmndOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmndOK.Location = New System.Drawing.Point(497, 68)
        Me.CmndOK.Name = "CmndOK"
        Me.CmndOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmndOK.Size = New System.Drawing.Size(80, 27)
        Me.CmndOK.TabIndex = 1
        Me.CmndOK.Text = "OK"
        Me.CmndOK.UseVisualStyleBackColor = True
        '
        'TxtRemark
        '
        Me.TxtRemark.AcceptsReturn = True
        Me.TxtRemark.BackColor = System.Drawing.SystemColors.Window
        Me.TxtRemark.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtRemark.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtRemark.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtRemark.Location = New System.Drawing.Point(4, 8)
        Me.TxtRemark.MaxLength = 128
        Me.TxtRemark.Multiline = True
        Me.TxtRemark.Name = "TxtRemark"
        Me.TxtRemark.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtRemark.Size = New System.Drawing.Size(573, 41)
        Me.TxtRemark.TabIndex = 0
        '
        'FrmStartCashRemark
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(585, 103)
        Me.Controls.Add(Me.CmndOK)
        Me.Controls.Add(Me.TxtRemark)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 24)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmStartCashRemark"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Commentaires"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
