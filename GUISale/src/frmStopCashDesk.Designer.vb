<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStopCashDesk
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
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStopCashDesk))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.mskDate = New GXMask.GMask
        Me.mskMainStartCash = New GXNumeric.GNumeric
        Me.mskSecondStartCash = New GXNumeric.GNumeric
        Me.LblStartCash = New System.Windows.Forms.Label
        Me.lbl = New System.Windows.Forms.Label
        CType(Me.mskDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskMainStartCash, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskSecondStartCash, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(157, 148)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(243, 148)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'mskDate
        '
        Me.mskDate.BackColor = System.Drawing.SystemColors.Window
        Me.mskDate.BorderStyle = 1
        Me.mskDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskDate.FontBold = False
        Me.mskDate.FontSize = 10
        Me.mskDate.GEnabled = True
        Me.mskDate.Location = New System.Drawing.Point(184, 21)
        Me.mskDate.Mask = "##/##/####"
        Me.mskDate.MaxLength = 0
        Me.mskDate.Name = "mskDate"
        Me.mskDate.PasswordChar = Nothing
        Me.mskDate.PromptInclude = True
        Me.mskDate.Size = New System.Drawing.Size(139, 23)
        Me.mskDate.TabIndex = 3
        Me.mskDate.UpperLower = True
        '
        'mskMainStartCash
        '
        Me.mskMainStartCash.BackColor = System.Drawing.SystemColors.Window
        Me.mskMainStartCash.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskMainStartCash.FontSize = 10
        Me.mskMainStartCash.GAllowEmpty = False
        Me.mskMainStartCash.GEnabled = True
        Me.mskMainStartCash.Location = New System.Drawing.Point(184, 59)
        Me.mskMainStartCash.Name = "mskMainStartCash"
        Me.mskMainStartCash.Negative = False
        Me.mskMainStartCash.Size = New System.Drawing.Size(139, 23)
        Me.mskMainStartCash.TabIndex = 5
        Me.mskMainStartCash.ViewFormat = ""
        '
        'mskSecondStartCash
        '
        Me.mskSecondStartCash.BackColor = System.Drawing.SystemColors.Window
        Me.mskSecondStartCash.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskSecondStartCash.FontSize = 10
        Me.mskSecondStartCash.GAllowEmpty = False
        Me.mskSecondStartCash.GEnabled = True
        Me.mskSecondStartCash.Location = New System.Drawing.Point(184, 97)
        Me.mskSecondStartCash.Name = "mskSecondStartCash"
        Me.mskSecondStartCash.Negative = False
        Me.mskSecondStartCash.Size = New System.Drawing.Size(139, 23)
        Me.mskSecondStartCash.TabIndex = 6
        Me.mskSecondStartCash.ViewFormat = ""
        '
        'LblStartCash
        '
        Me.LblStartCash.BackColor = System.Drawing.SystemColors.Control
        Me.LblStartCash.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblStartCash.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblStartCash.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblStartCash.Location = New System.Drawing.Point(14, 62)
        Me.LblStartCash.Name = "LblStartCash"
        Me.LblStartCash.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblStartCash.Size = New System.Drawing.Size(117, 16)
        Me.LblStartCash.TabIndex = 4
        Me.LblStartCash.Text = "Fond de caisse :"
        '
        'lbl
        '
        Me.lbl.AutoSize = True
        Me.lbl.BackColor = System.Drawing.SystemColors.Control
        Me.lbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl.Location = New System.Drawing.Point(14, 24)
        Me.lbl.Name = "lbl"
        Me.lbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl.Size = New System.Drawing.Size(53, 16)
        Me.lbl.TabIndex = 2
        Me.lbl.Text = "&Libellé :"
        '
        'frmStopCashDesk
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(335, 185)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.mskDate)
        Me.Controls.Add(Me.mskMainStartCash)
        Me.Controls.Add(Me.mskSecondStartCash)
        Me.Controls.Add(Me.LblStartCash)
        Me.Controls.Add(Me.lbl)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 32)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStopCashDesk"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmStopCashDesk"
        CType(Me.mskDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskMainStartCash, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskSecondStartCash, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents mskDate As GXMask.GMask
	Public WithEvents mskMainStartCash As GXNumeric.GNumeric
    Public WithEvents mskSecondStartCash As GXNumeric.GNumeric
	Public WithEvents LblStartCash As System.Windows.Forms.Label
	Public WithEvents lbl As System.Windows.Forms.Label
#End Region
End Class
