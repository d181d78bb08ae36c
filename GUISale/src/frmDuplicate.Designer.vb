Imports GUI

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDuplicate
    Inherits System.Windows.Forms.Form

    'Libère les ressources utilisées.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gnumFirstTicket = New GXNumeric.GNumeric
        Me.lblNumFirstTicket = New System.Windows.Forms.Label
        Me.lblNumLastTicket = New System.Windows.Forms.Label
        Me.gnumLastTicket = New GXNumeric.GNumeric
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        CType(Me.gnumFirstTicket, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gnumLastTicket, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gnumFirstTicket
        '
        Me.gnumFirstTicket.BackColor = System.Drawing.SystemColors.Window
        Me.gnumFirstTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gnumFirstTicket.FontSize = CType(10, Short)
        Me.gnumFirstTicket.GAllowEmpty = False
        Me.gnumFirstTicket.GEnabled = True
        Me.gnumFirstTicket.Location = New System.Drawing.Point(168, 16)
        Me.gnumFirstTicket.Name = "gnumFirstTicket"
        Me.gnumFirstTicket.Negative = False
        Me.gnumFirstTicket.Size = New System.Drawing.Size(99, 23)
        Me.gnumFirstTicket.TabIndex = 22
        Me.gnumFirstTicket.ViewFormat = ""
        '
        'lblNumFirstTicket
        '
        Me.lblNumFirstTicket.AutoSize = True
        Me.lblNumFirstTicket.BackColor = System.Drawing.SystemColors.Control
        Me.lblNumFirstTicket.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNumFirstTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumFirstTicket.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNumFirstTicket.Location = New System.Drawing.Point(15, 19)
        Me.lblNumFirstTicket.Name = "lblNumFirstTicket"
        Me.lblNumFirstTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNumFirstTicket.Size = New System.Drawing.Size(111, 16)
        Me.lblNumFirstTicket.TabIndex = 21
        Me.lblNumFirstTicket.Text = "Premier Numéro :"
        '
        'lblNumLastTicket
        '
        Me.lblNumLastTicket.AutoSize = True
        Me.lblNumLastTicket.BackColor = System.Drawing.SystemColors.Control
        Me.lblNumLastTicket.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNumLastTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumLastTicket.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNumLastTicket.Location = New System.Drawing.Point(15, 51)
        Me.lblNumLastTicket.Name = "lblNumLastTicket"
        Me.lblNumLastTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNumLastTicket.Size = New System.Drawing.Size(108, 16)
        Me.lblNumLastTicket.TabIndex = 23
        Me.lblNumLastTicket.Text = "Dernier Numéro :"
        '
        'gnumLastTicket
        '
        Me.gnumLastTicket.BackColor = System.Drawing.SystemColors.Window
        Me.gnumLastTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gnumLastTicket.FontSize = CType(10, Short)
        Me.gnumLastTicket.GAllowEmpty = False
        Me.gnumLastTicket.GEnabled = True
        Me.gnumLastTicket.Location = New System.Drawing.Point(168, 48)
        Me.gnumLastTicket.Name = "gnumLastTicket"
        Me.gnumLastTicket.Negative = False
        Me.gnumLastTicket.Size = New System.Drawing.Size(99, 23)
        Me.gnumLastTicket.TabIndex = 24
        Me.gnumLastTicket.ViewFormat = ""
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(187, 101)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 26
        Me.cmdCancel.Text = "&Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(101, 101)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 25
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmDuplicate
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.ClientSize = New System.Drawing.Size(279, 138)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.gnumLastTicket)
        Me.Controls.Add(Me.lblNumLastTicket)
        Me.Controls.Add(Me.gnumFirstTicket)
        Me.Controls.Add(Me.lblNumFirstTicket)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDuplicate"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmDuplicate"
        CType(Me.gnumFirstTicket, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gnumLastTicket, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents gnumFirstTicket As GXNumeric.GNumeric
    Public WithEvents lblNumFirstTicket As System.Windows.Forms.Label
    Public WithEvents lblNumLastTicket As System.Windows.Forms.Label
    Public WithEvents gnumLastTicket As GXNumeric.GNumeric
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
End Class
