<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmServers
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmServers))
        Me.cmdClose = New System.Windows.Forms.Button
        Me.listViewServers = New System.Windows.Forms.ListView
        Me.ImageList16x16 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdReconnect = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(298, 176)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(92, 27)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "cmdClose"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'listViewServers
        '
        Me.listViewServers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.listViewServers.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.listViewServers.LabelWrap = False
        Me.listViewServers.Location = New System.Drawing.Point(4, 7)
        Me.listViewServers.MultiSelect = False
        Me.listViewServers.Name = "listViewResources"
        Me.listViewServers.Size = New System.Drawing.Size(386, 163)
        Me.listViewServers.SmallImageList = Me.ImageList16x16
        Me.listViewServers.TabIndex = 0
        Me.listViewServers.UseCompatibleStateImageBehavior = False
        '
        'ImageList16x16
        '
        Me.ImageList16x16.ImageStream = CType(resources.GetObject("ImageList16x16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList16x16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList16x16.Images.SetKeyName(0, "data_ok.png")
        Me.ImageList16x16.Images.SetKeyName(1, "data_error.png")
        '
        'cmdReconnect
        '
        Me.cmdReconnect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdReconnect.BackColor = System.Drawing.SystemColors.Control
        Me.cmdReconnect.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdReconnect.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReconnect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdReconnect.Location = New System.Drawing.Point(184, 176)
        Me.cmdReconnect.Name = "cmdReconnect"
        Me.cmdReconnect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdReconnect.Size = New System.Drawing.Size(108, 27)
        Me.cmdReconnect.TabIndex = 1
        Me.cmdReconnect.Text = "cmdReconnect"
        Me.cmdReconnect.UseVisualStyleBackColor = True
        '
        'frmResource
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(394, 208)
        Me.Controls.Add(Me.cmdReconnect)
        Me.Controls.Add(Me.listViewServers)
        Me.Controls.Add(Me.cmdClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmResource"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmResource"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents listViewServers As System.Windows.Forms.ListView
    Friend WithEvents ImageList16x16 As System.Windows.Forms.ImageList
    Public WithEvents cmdReconnect As System.Windows.Forms.Button
End Class
