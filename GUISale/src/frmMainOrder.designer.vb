<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainOrder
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
    Public ToolTip1 As System.Windows.Forms.ToolTip

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainOrder))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdFollowUp = New System.Windows.Forms.Button
        Me.cmdPayment = New System.Windows.Forms.Button
        Me.cmdOrder = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cmdFollowUp
        '
        Me.cmdFollowUp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFollowUp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFollowUp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFollowUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFollowUp.Location = New System.Drawing.Point(15, 114)
        Me.cmdFollowUp.Name = "cmdFollowUp"
        Me.cmdFollowUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFollowUp.Size = New System.Drawing.Size(197, 27)
        Me.cmdFollowUp.TabIndex = 2
        Me.cmdFollowUp.Text = "cmdFollowUp"
        Me.cmdFollowUp.UseVisualStyleBackColor = True
        '
        'cmdPayment
        '
        Me.cmdPayment.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPayment.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPayment.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPayment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPayment.Location = New System.Drawing.Point(15, 65)
        Me.cmdPayment.Name = "cmdPayment"
        Me.cmdPayment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPayment.Size = New System.Drawing.Size(197, 27)
        Me.cmdPayment.TabIndex = 1
        Me.cmdPayment.Text = "cmdPayment"
        Me.cmdPayment.UseVisualStyleBackColor = True
        '
        'cmdOrder
        '
        Me.cmdOrder.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOrder.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOrder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOrder.Location = New System.Drawing.Point(15, 17)
        Me.cmdOrder.Name = "cmdOrder"
        Me.cmdOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOrder.Size = New System.Drawing.Size(197, 27)
        Me.cmdOrder.TabIndex = 0
        Me.cmdOrder.Text = "cmdOrder"
        Me.cmdOrder.UseVisualStyleBackColor = True
        '
        'frmMainOrder
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(230, 159)
        Me.Controls.Add(Me.cmdFollowUp)
        Me.Controls.Add(Me.cmdPayment)
        Me.Controls.Add(Me.cmdOrder)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMainOrder"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmMainOrder"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmdFollowUp As System.Windows.Forms.Button
    Public WithEvents cmdPayment As System.Windows.Forms.Button
    Public WithEvents cmdOrder As System.Windows.Forms.Button
#End Region
End Class
