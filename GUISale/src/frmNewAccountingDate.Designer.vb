Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewAccountingDate
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewAccountingDate))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pctAccountingDate = New System.Windows.Forms.PictureBox
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lblDate = New System.Windows.Forms.Label
        Me.mskAccountingDate = New GXMask.GMask
        CType(Me.pctAccountingDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskAccountingDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pctAccountingDate
        '
        Me.pctAccountingDate.BackColor = System.Drawing.SystemColors.Control
        Me.pctAccountingDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctAccountingDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pctAccountingDate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctAccountingDate.Image = CType(resources.GetObject("pctAccountingDate.Image"), System.Drawing.Image)
        Me.pctAccountingDate.Location = New System.Drawing.Point(255, 6)
        Me.pctAccountingDate.Name = "pctAccountingDate"
        Me.pctAccountingDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctAccountingDate.Size = New System.Drawing.Size(32, 32)
        Me.pctAccountingDate.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pctAccountingDate.TabIndex = 4
        Me.pctAccountingDate.TabStop = False
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(115, 99)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(80, 27)
        Me.cmdOk.TabIndex = 2
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(201, 99)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lblDate
        '
        Me.lblDate.AutoSize = True
        Me.lblDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDate.Location = New System.Drawing.Point(15, 48)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDate.Size = New System.Drawing.Size(106, 16)
        Me.lblDate.TabIndex = 0
        Me.lblDate.Text = "Date comptable :"
        '
        'mskAccountingDate
        '
        Me.mskAccountingDate.BackColor = System.Drawing.SystemColors.Window
        Me.mskAccountingDate.BorderStyle = CType(1, Short)
        Me.mskAccountingDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskAccountingDate.FontBold = False
        Me.mskAccountingDate.FontSize = CType(10, Short)
        Me.mskAccountingDate.GEnabled = True
        Me.mskAccountingDate.Location = New System.Drawing.Point(138, 45)
        Me.mskAccountingDate.Mask = Nothing
        Me.mskAccountingDate.MaxLength = CType(0, Short)
        Me.mskAccountingDate.Name = "mskAccountingDate"
        Me.mskAccountingDate.PasswordChar = Nothing
        Me.mskAccountingDate.PromptInclude = True
        Me.mskAccountingDate.Size = New System.Drawing.Size(105, 23)
        Me.mskAccountingDate.TabIndex = 1
        Me.mskAccountingDate.UpperLower = True
        '
        'frmNewAccountingDate
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(293, 139)
        Me.Controls.Add(Me.mskAccountingDate)
        Me.Controls.Add(Me.pctAccountingDate)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblDate)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNewAccountingDate"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmNewAccountingDate"
        CType(Me.pctAccountingDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskAccountingDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents pctAccountingDate As System.Windows.Forms.PictureBox
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents mskAccountingDate As GXMask.GMask
    Public WithEvents lblDate As System.Windows.Forms.Label
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Requise par le Concepteur Windows Form
	Private components As System.ComponentModel.IContainer
#End Region
End Class
