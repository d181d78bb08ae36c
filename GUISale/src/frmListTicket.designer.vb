<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmListTicket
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmListTicket))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.GComboTicket = New GXCombo.GCombo
        Me.GComboPriceGroup = New GXCombo.GCombo
        Me.lblTicket = New System.Windows.Forms.Label
        Me.lblPriceGroup = New System.Windows.Forms.Label
        CType(Me.GComboTicket, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboPriceGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(403, 112)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 4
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
        Me.cmdCancel.Location = New System.Drawing.Point(489, 112)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "&Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GComboTicket
        '
        Me.GComboTicket.BackColor = System.Drawing.SystemColors.Window
        Me.GComboTicket.BoundColumn = Nothing
        Me.GComboTicket.BoundText = ""
        Me.GComboTicket.DSN = Nothing
        Me.GComboTicket.FontSize = CType(10, Short)
        Me.GComboTicket.GEnabled = True
        Me.GComboTicket.ListField = Nothing
        Me.GComboTicket.Location = New System.Drawing.Point(176, 16)
        Me.GComboTicket.Mask = Nothing
        Me.GComboTicket.MaxLength = CType(0, Short)
        Me.GComboTicket.Name = "GComboTicket"
        Me.GComboTicket.SelectedIndex = -1
        Me.GComboTicket.Size = New System.Drawing.Size(393, 25)
        Me.GComboTicket.SQL = Nothing
        Me.GComboTicket.TabIndex = 1
        Me.GComboTicket.Tabul = False
        Me.GComboTicket.TextProportion = 0.21R
        Me.GComboTicket.UpperLower = False
        Me.GComboTicket.VisibleText = True
        '
        'GComboPriceGroup
        '
        Me.GComboPriceGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboPriceGroup.BoundColumn = Nothing
        Me.GComboPriceGroup.BoundText = ""
        Me.GComboPriceGroup.DSN = Nothing
        Me.GComboPriceGroup.FontSize = CType(10, Short)
        Me.GComboPriceGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboPriceGroup.GEnabled = True
        Me.GComboPriceGroup.ListField = Nothing
        Me.GComboPriceGroup.Location = New System.Drawing.Point(176, 64)
        Me.GComboPriceGroup.Mask = Nothing
        Me.GComboPriceGroup.MaxLength = CType(5, Short)
        Me.GComboPriceGroup.Name = "GComboPriceGroup"
        Me.GComboPriceGroup.SelectedIndex = -1
        Me.GComboPriceGroup.Size = New System.Drawing.Size(393, 25)
        Me.GComboPriceGroup.SQL = Nothing
        Me.GComboPriceGroup.TabIndex = 3
        Me.GComboPriceGroup.Tabul = False
        Me.GComboPriceGroup.TextProportion = 0.21R
        Me.GComboPriceGroup.UpperLower = False
        Me.GComboPriceGroup.VisibleText = True
        '
        'lblTicket
        '
        Me.lblTicket.BackColor = System.Drawing.Color.Transparent
        Me.lblTicket.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTicket.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTicket.Location = New System.Drawing.Point(16, 24)
        Me.lblTicket.Name = "lblTicket"
        Me.lblTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTicket.Size = New System.Drawing.Size(147, 21)
        Me.lblTicket.TabIndex = 0
        Me.lblTicket.Text = "Ticket :"
        '
        'lblPriceGroup
        '
        Me.lblPriceGroup.BackColor = System.Drawing.Color.Transparent
        Me.lblPriceGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPriceGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPriceGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPriceGroup.Location = New System.Drawing.Point(16, 68)
        Me.lblPriceGroup.Name = "lblPriceGroup"
        Me.lblPriceGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPriceGroup.Size = New System.Drawing.Size(147, 21)
        Me.lblPriceGroup.TabIndex = 2
        Me.lblPriceGroup.Text = "Rate Group :"
        '
        'frmListTicket
        '
        Me.AcceptButton = Me.cmdOK
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(577, 153)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.GComboTicket)
        Me.Controls.Add(Me.GComboPriceGroup)
        Me.Controls.Add(Me.lblTicket)
        Me.Controls.Add(Me.lblPriceGroup)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 25)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmListTicket"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select a ticket or a rate group"
        CType(Me.GComboTicket, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboPriceGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents GComboTicket As GXCombo.GCombo
    Public WithEvents GComboPriceGroup As GXCombo.GCombo
    Public WithEvents lblTicket As System.Windows.Forms.Label
    Public WithEvents lblPriceGroup As System.Windows.Forms.Label
#End Region
End Class
