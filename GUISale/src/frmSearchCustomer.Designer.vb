Option Strict Off
Option Explicit On
Partial Class frmSearchCustomer
#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSearchCustomer))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmbVoucher = New System.Windows.Forms.ComboBox
        Me.CmdHelp = New System.Windows.Forms.Button
        Me.GComboCustomer = New GXCombo.GCombo
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.CmdNext = New System.Windows.Forms.Button
        Me.CmdSearch = New System.Windows.Forms.Button
        Me.LblVoucher = New System.Windows.Forms.Label
        Me.LblCustomer = New System.Windows.Forms.Label
        CType(Me.GComboCustomer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CmbVoucher
        '
        Me.CmbVoucher.BackColor = System.Drawing.SystemColors.Window
        Me.CmbVoucher.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbVoucher.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbVoucher.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbVoucher.Location = New System.Drawing.Point(168, 59)
        Me.CmbVoucher.Name = "CmbVoucher"
        Me.CmbVoucher.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbVoucher.Size = New System.Drawing.Size(273, 24)
        Me.CmbVoucher.TabIndex = 3
        '
        'CmdHelp
        '
        Me.CmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.CmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdHelp.Location = New System.Drawing.Point(352, 119)
        Me.CmdHelp.Name = "CmdHelp"
        Me.CmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdHelp.Size = New System.Drawing.Size(89, 27)
        Me.CmdHelp.TabIndex = 7
        Me.CmdHelp.Text = "A&ide"
        Me.CmdHelp.UseVisualStyleBackColor = True
        '
        'GComboCustomer
        '
        Me.GComboCustomer.BackColor = System.Drawing.SystemColors.Window
        Me.GComboCustomer.BoundColumn = Nothing
        Me.GComboCustomer.BoundText = ""
        Me.GComboCustomer.DSN = Nothing
        Me.GComboCustomer.FontSize = CType(10, Short)
        Me.GComboCustomer.GEnabled = True
        Me.GComboCustomer.ListField = Nothing
        Me.GComboCustomer.Location = New System.Drawing.Point(167, 13)
        Me.GComboCustomer.Mask = Nothing
        Me.GComboCustomer.MaxLength = CType(5, Short)
        Me.GComboCustomer.Name = "GComboCustomer"
        Me.GComboCustomer.SelectedIndex = -1
        Me.GComboCustomer.Size = New System.Drawing.Size(273, 25)
        Me.GComboCustomer.SQL = Nothing
        Me.GComboCustomer.TabIndex = 1
        Me.GComboCustomer.Tabul = True
        Me.GComboCustomer.TextProportion = 0.25
        Me.GComboCustomer.UpperLower = False
        Me.GComboCustomer.VisibleText = True
        '
        'CmdCancel
        '
        Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdCancel.Location = New System.Drawing.Point(257, 119)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdCancel.Size = New System.Drawing.Size(89, 27)
        Me.CmdCancel.TabIndex = 6
        Me.CmdCancel.Text = "&Annuler"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'CmdNext
        '
        Me.CmdNext.BackColor = System.Drawing.SystemColors.Control
        Me.CmdNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdNext.Enabled = False
        Me.CmdNext.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdNext.Location = New System.Drawing.Point(162, 119)
        Me.CmdNext.Name = "CmdNext"
        Me.CmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdNext.Size = New System.Drawing.Size(89, 27)
        Me.CmdNext.TabIndex = 5
        Me.CmdNext.Text = "&Suivant"
        Me.CmdNext.UseVisualStyleBackColor = True
        '
        'CmdSearch
        '
        Me.CmdSearch.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdSearch.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSearch.Location = New System.Drawing.Point(67, 119)
        Me.CmdSearch.Name = "CmdSearch"
        Me.CmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdSearch.Size = New System.Drawing.Size(89, 27)
        Me.CmdSearch.TabIndex = 4
        Me.CmdSearch.Text = "&Rechercher"
        Me.CmdSearch.UseVisualStyleBackColor = True
        '
        'LblVoucher
        '
        Me.LblVoucher.AutoSize = True
        Me.LblVoucher.BackColor = System.Drawing.SystemColors.Control
        Me.LblVoucher.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblVoucher.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblVoucher.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblVoucher.Location = New System.Drawing.Point(15, 63)
        Me.LblVoucher.Name = "LblVoucher"
        Me.LblVoucher.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblVoucher.Size = New System.Drawing.Size(147, 16)
        Me.LblVoucher.TabIndex = 2
        Me.LblVoucher.Text = "Numéro de commande :"
        '
        'LblCustomer
        '
        Me.LblCustomer.AutoSize = True
        Me.LblCustomer.BackColor = System.Drawing.SystemColors.Control
        Me.LblCustomer.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblCustomer.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCustomer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblCustomer.Location = New System.Drawing.Point(14, 18)
        Me.LblCustomer.Name = "LblCustomer"
        Me.LblCustomer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblCustomer.Size = New System.Drawing.Size(113, 16)
        Me.LblCustomer.TabIndex = 0
        Me.LblCustomer.Text = "Client en compte :"
        '
        'frmSearchCustomer
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(456, 156)
        Me.Controls.Add(Me.CmbVoucher)
        Me.Controls.Add(Me.CmdHelp)
        Me.Controls.Add(Me.GComboCustomer)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdNext)
        Me.Controls.Add(Me.CmdSearch)
        Me.Controls.Add(Me.LblVoucher)
        Me.Controls.Add(Me.LblCustomer)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSearchCustomer"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Recherche client en compte"
        CType(Me.GComboCustomer, System.ComponentModel.ISupportInitialize).EndInit()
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
    Public WithEvents CmbVoucher As System.Windows.Forms.ComboBox
    Public WithEvents CmdHelp As System.Windows.Forms.Button
    Public WithEvents GComboCustomer As GXCombo.GCombo
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdNext As System.Windows.Forms.Button
    Public WithEvents CmdSearch As System.Windows.Forms.Button
    Public WithEvents LblVoucher As System.Windows.Forms.Label
    Public WithEvents LblCustomer As System.Windows.Forms.Label
#End Region 
End Class
