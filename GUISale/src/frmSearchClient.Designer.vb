Option Strict Off
Option Explicit On

Partial Class frmSearchClient
#Region "Windows Form Designer generated code "
	Public Sub New()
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
	Public WithEvents CmdSearch As System.Windows.Forms.Button
	Public WithEvents cmdNext As System.Windows.Forms.Button
	Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdHelp As System.Windows.Forms.Button
    Public WithEvents cmdClient As System.Windows.Forms.Button
    Public WithEvents lblClient As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSearchClient))
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.CmdSearch = New System.Windows.Forms.Button()
    Me.cmdNext = New System.Windows.Forms.Button()
    Me.CmdCancel = New System.Windows.Forms.Button()
    Me.CmdHelp = New System.Windows.Forms.Button()
    Me.cmdClient = New System.Windows.Forms.Button()
    Me.lblClient = New System.Windows.Forms.Label()
    Me.SuspendLayout()
    '
    'CmdSearch
    '
    Me.CmdSearch.BackColor = System.Drawing.SystemColors.Control
    Me.CmdSearch.Cursor = System.Windows.Forms.Cursors.Default
    Me.CmdSearch.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.CmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
    Me.CmdSearch.Location = New System.Drawing.Point(60, 86)
    Me.CmdSearch.Name = "CmdSearch"
    Me.CmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.CmdSearch.Size = New System.Drawing.Size(89, 27)
    Me.CmdSearch.TabIndex = 2
    Me.CmdSearch.Text = "&Rechercher"
    Me.CmdSearch.UseVisualStyleBackColor = True
    '
    'cmdNext
    '
    Me.cmdNext.BackColor = System.Drawing.SystemColors.Control
    Me.cmdNext.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdNext.Enabled = False
    Me.cmdNext.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdNext.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdNext.Location = New System.Drawing.Point(155, 86)
    Me.cmdNext.Name = "cmdNext"
    Me.cmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdNext.Size = New System.Drawing.Size(89, 27)
    Me.cmdNext.TabIndex = 3
    Me.cmdNext.Text = "&Suivant"
    Me.cmdNext.UseVisualStyleBackColor = True
    '
    'CmdCancel
    '
    Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
    Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
    Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.CmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
    Me.CmdCancel.Location = New System.Drawing.Point(250, 86)
    Me.CmdCancel.Name = "CmdCancel"
    Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.CmdCancel.Size = New System.Drawing.Size(89, 27)
    Me.CmdCancel.TabIndex = 4
    Me.CmdCancel.Text = "&Annuler"
    Me.CmdCancel.UseVisualStyleBackColor = True
    '
    'CmdHelp
    '
    Me.CmdHelp.BackColor = System.Drawing.SystemColors.Control
    Me.CmdHelp.Cursor = System.Windows.Forms.Cursors.Default
    Me.CmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.CmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
    Me.CmdHelp.Location = New System.Drawing.Point(345, 86)
    Me.CmdHelp.Name = "CmdHelp"
    Me.CmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.CmdHelp.Size = New System.Drawing.Size(89, 27)
    Me.CmdHelp.TabIndex = 5
    Me.CmdHelp.Text = "A&ide"
    Me.CmdHelp.UseVisualStyleBackColor = True
    '
    'cmdClient
    '
    Me.cmdClient.BackColor = System.Drawing.SystemColors.Control
    Me.cmdClient.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdClient.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdClient.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdClient.Image = CType(resources.GetObject("cmdClient.Image"), System.Drawing.Image)
    Me.cmdClient.ImageAlign = System.Drawing.ContentAlignment.TopCenter
    Me.cmdClient.Location = New System.Drawing.Point(27, 6)
    Me.cmdClient.Name = "cmdClient"
    Me.cmdClient.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdClient.Size = New System.Drawing.Size(63, 58)
    Me.cmdClient.TabIndex = 0
    Me.cmdClient.TabStop = False
    Me.cmdClient.Text = "Clie&nt"
    Me.cmdClient.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.cmdClient.UseVisualStyleBackColor = True
    '
    'lblClient
    '
    Me.lblClient.AutoSize = True
    Me.lblClient.BackColor = System.Drawing.SystemColors.Control
    Me.lblClient.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblClient.Enabled = False
    Me.lblClient.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblClient.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.lblClient.Location = New System.Drawing.Point(120, 21)
    Me.lblClient.Name = "lblClient"
    Me.lblClient.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblClient.Size = New System.Drawing.Size(71, 19)
    Me.lblClient.TabIndex = 1
    Me.lblClient.Text = "lblClient"
    '
    'frmSearchClient
    '
    Me.AcceptButton = Me.cmdClient
    Me.CancelButton = Me.CmdCancel
    Me.ClientSize = New System.Drawing.Size(445, 122)
    Me.Controls.Add(Me.CmdSearch)
    Me.Controls.Add(Me.cmdNext)
    Me.Controls.Add(Me.CmdCancel)
    Me.Controls.Add(Me.CmdHelp)
    Me.Controls.Add(Me.cmdClient)
    Me.Controls.Add(Me.lblClient)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Location = New System.Drawing.Point(3, 22)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmSearchClient"
    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Recherche client"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
#End Region 
End Class
