<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaveConfig
#Region "Windows Form Designer generated code"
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSaveConfig))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.optCashDeskModel = New System.Windows.Forms.RadioButton
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.optUser = New System.Windows.Forms.RadioButton
        Me.optCashDesk = New System.Windows.Forms.RadioButton
        Me.SuspendLayout()
        '
        'optCashDeskModel
        '
        Me.optCashDeskModel.BackColor = System.Drawing.SystemColors.Control
        Me.optCashDeskModel.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCashDeskModel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCashDeskModel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCashDeskModel.Location = New System.Drawing.Point(58, 65)
        Me.optCashDeskModel.Name = "optCashDeskModel"
        Me.optCashDeskModel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCashDeskModel.Size = New System.Drawing.Size(241, 21)
        Me.optCashDeskModel.TabIndex = 1
        Me.optCashDeskModel.TabStop = True
        Me.optCashDeskModel.Text = "Configuration point de vente"
        Me.optCashDeskModel.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(274, 153)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(188, 153)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'optUser
        '
        Me.optUser.BackColor = System.Drawing.SystemColors.Control
        Me.optUser.Cursor = System.Windows.Forms.Cursors.Default
        Me.optUser.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optUser.Location = New System.Drawing.Point(58, 19)
        Me.optUser.Name = "optUser"
        Me.optUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optUser.Size = New System.Drawing.Size(241, 21)
        Me.optUser.TabIndex = 0
        Me.optUser.TabStop = True
        Me.optUser.Text = "Configuration utilisateur"
        Me.optUser.UseVisualStyleBackColor = False
        '
        'optCashDesk
        '
        Me.optCashDesk.BackColor = System.Drawing.SystemColors.Control
        Me.optCashDesk.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCashDesk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCashDesk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCashDesk.Location = New System.Drawing.Point(58, 111)
        Me.optCashDesk.Name = "optCashDesk"
        Me.optCashDesk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCashDesk.Size = New System.Drawing.Size(241, 17)
        Me.optCashDesk.TabIndex = 2
        Me.optCashDesk.TabStop = True
        Me.optCashDesk.Text = "Configuration caisse"
        Me.optCashDesk.UseVisualStyleBackColor = False
        '
        'frmSaveConfig
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(366, 192)
        Me.Controls.Add(Me.optCashDeskModel)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.optUser)
        Me.Controls.Add(Me.optCashDesk)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 26)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaveConfig"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Enregistrer sous ..."
        Me.ResumeLayout(False)

    End Sub
#End Region 
	Public WithEvents optCashDeskModel As System.Windows.Forms.RadioButton
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents optUser As System.Windows.Forms.RadioButton
    Public WithEvents optCashDesk As System.Windows.Forms.RadioButton
    Public ToolTip1 As System.Windows.Forms.ToolTip
End Class
