Imports System.ComponentModel
Imports GUI

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGetSupport
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.   
    'Do not modify it using the code editor.
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents lstSupports As System.Windows.Forms.ListBox
    Public WithEvents cmdAction As System.Windows.Forms.Button
    Public WithEvents FraSupport As System.Windows.Forms.GroupBox
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGetSupport))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdClose = New System.Windows.Forms.Button
        Me.FraSupport = New System.Windows.Forms.GroupBox
        Me.lstSupports = New System.Windows.Forms.ListBox
        Me.cmdAction = New System.Windows.Forms.Button
        Me.FraSupport.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(341, 368)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(80, 27)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "&Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'FraSupport
        '
        Me.FraSupport.BackColor = System.Drawing.SystemColors.Control
        Me.FraSupport.Controls.Add(Me.lstSupports)
        Me.FraSupport.Controls.Add(Me.cmdAction)
        Me.FraSupport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraSupport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraSupport.Location = New System.Drawing.Point(9, 6)
        Me.FraSupport.Name = "FraSupport"
        Me.FraSupport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraSupport.Size = New System.Drawing.Size(412, 356)
        Me.FraSupport.TabIndex = 5
        Me.FraSupport.TabStop = False
        '
        'lstSupports
        '
        Me.lstSupports.BackColor = System.Drawing.SystemColors.Window
        Me.lstSupports.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstSupports.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstSupports.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstSupports.ItemHeight = 16
        Me.lstSupports.Location = New System.Drawing.Point(12, 21)
        Me.lstSupports.Name = "lstSupports"
        Me.lstSupports.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstSupports.Size = New System.Drawing.Size(394, 292)
        Me.lstSupports.TabIndex = 0
        '
        'cmdAction
        '
        Me.cmdAction.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAction.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAction.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAction.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.Location = New System.Drawing.Point(326, 319)
        Me.cmdAction.Name = "cmdAction"
        Me.cmdAction.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAction.Size = New System.Drawing.Size(80, 27)
        Me.cmdAction.TabIndex = 3
        Me.cmdAction.Text = "Action"
        Me.cmdAction.UseVisualStyleBackColor = True
        '
        'frmGetSupport
        '
        Me.AcceptButton = Me.cmdAction
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(429, 406)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.FraSupport)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGetSupport"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Support"
        Me.FraSupport.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
