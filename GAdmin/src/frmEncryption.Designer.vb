Partial Class frmEncryption
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEncryption))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.cmbCryptorCodingType = New System.Windows.Forms.ComboBox
        Me.cmdLoadFile = New System.Windows.Forms.Button
        Me.cmdDecrypt = New System.Windows.Forms.Button
        Me.cmdEncrypt = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSaveAs = New System.Windows.Forms.Button
        Me.txtFile = New System.Windows.Forms.TextBox
        Me.cmdSearch = New System.Windows.Forms.Button
        Me.txtPath = New System.Windows.Forms.TextBox
        Me.lblCodingType = New System.Windows.Forms.Label
        Me.lblPath = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'cmbCryptorCodingType
        '
        Me.cmbCryptorCodingType.BackColor = System.Drawing.SystemColors.Window
        Me.cmbCryptorCodingType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbCryptorCodingType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCryptorCodingType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCryptorCodingType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbCryptorCodingType.Location = New System.Drawing.Point(93, 5)
        Me.cmbCryptorCodingType.Name = "cmbCryptorCodingType"
        Me.cmbCryptorCodingType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbCryptorCodingType.Size = New System.Drawing.Size(81, 24)
        Me.cmbCryptorCodingType.TabIndex = 9
        '
        'cmdLoadFile
        '
        Me.cmdLoadFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdLoadFile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLoadFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLoadFile.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLoadFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLoadFile.Location = New System.Drawing.Point(130, 343)
        Me.cmdLoadFile.Name = "cmdLoadFile"
        Me.cmdLoadFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLoadFile.Size = New System.Drawing.Size(88, 27)
        Me.cmdLoadFile.TabIndex = 4
        Me.cmdLoadFile.Text = "cmdLoadFile"
        Me.cmdLoadFile.UseVisualStyleBackColor = True
        '
        'cmdDecrypt
        '
        Me.cmdDecrypt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDecrypt.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDecrypt.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDecrypt.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDecrypt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDecrypt.Location = New System.Drawing.Point(224, 343)
        Me.cmdDecrypt.Name = "cmdDecrypt"
        Me.cmdDecrypt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDecrypt.Size = New System.Drawing.Size(88, 27)
        Me.cmdDecrypt.TabIndex = 5
        Me.cmdDecrypt.Text = "cmdDecrypt"
        Me.cmdDecrypt.UseVisualStyleBackColor = True
        '
        'cmdEncrypt
        '
        Me.cmdEncrypt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEncrypt.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEncrypt.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEncrypt.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEncrypt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEncrypt.Location = New System.Drawing.Point(318, 343)
        Me.cmdEncrypt.Name = "cmdEncrypt"
        Me.cmdEncrypt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEncrypt.Size = New System.Drawing.Size(88, 27)
        Me.cmdEncrypt.TabIndex = 6
        Me.cmdEncrypt.Text = "cmdEncrypt"
        Me.cmdEncrypt.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(542, 343)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(88, 27)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSaveAs
        '
        Me.cmdSaveAs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveAs.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSaveAs.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSaveAs.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSaveAs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSaveAs.Location = New System.Drawing.Point(412, 343)
        Me.cmdSaveAs.Name = "cmdSaveAs"
        Me.cmdSaveAs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSaveAs.Size = New System.Drawing.Size(124, 27)
        Me.cmdSaveAs.TabIndex = 7
        Me.cmdSaveAs.Text = "cmdSaveAs"
        Me.cmdSaveAs.UseVisualStyleBackColor = True
        '
        'txtFile
        '
        Me.txtFile.AcceptsReturn = True
        Me.txtFile.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFile.BackColor = System.Drawing.SystemColors.Window
        Me.txtFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFile.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFile.Location = New System.Drawing.Point(6, 63)
        Me.txtFile.MaxLength = 0
        Me.txtFile.Multiline = True
        Me.txtFile.Name = "txtFile"
        Me.txtFile.ReadOnly = True
        Me.txtFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFile.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtFile.Size = New System.Drawing.Size(624, 271)
        Me.txtFile.TabIndex = 3
        '
        'cmdSearch
        '
        Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSearch.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSearch.Location = New System.Drawing.Point(597, 32)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSearch.Size = New System.Drawing.Size(32, 27)
        Me.cmdSearch.TabIndex = 2
        Me.cmdSearch.Text = "..."
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'txtPath
        '
        Me.txtPath.AcceptsReturn = True
        Me.txtPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPath.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPath.Location = New System.Drawing.Point(93, 32)
        Me.txtPath.MaxLength = 0
        Me.txtPath.Name = "txtPath"
        Me.txtPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPath.Size = New System.Drawing.Size(496, 22)
        Me.txtPath.TabIndex = 1
        '
        'lblCodingType
        '
        Me.lblCodingType.AutoSize = True
        Me.lblCodingType.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodingType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodingType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodingType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCodingType.Location = New System.Drawing.Point(8, 8)
        Me.lblCodingType.Name = "lblCodingType"
        Me.lblCodingType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodingType.Size = New System.Drawing.Size(97, 16)
        Me.lblCodingType.TabIndex = 10
        Me.lblCodingType.Text = "lblCodingType :"
        '
        'lblPath
        '
        Me.lblPath.AutoSize = True
        Me.lblPath.BackColor = System.Drawing.SystemColors.Control
        Me.lblPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPath.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPath.Location = New System.Drawing.Point(8, 36)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPath.Size = New System.Drawing.Size(55, 16)
        Me.lblPath.TabIndex = 0
        Me.lblPath.Text = "lblPath :"
        '
        'frmEncryption
        '
        Me.AcceptButton = Me.cmdCancel
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(636, 384)
        Me.Controls.Add(Me.cmbCryptorCodingType)
        Me.Controls.Add(Me.cmdLoadFile)
        Me.Controls.Add(Me.cmdDecrypt)
        Me.Controls.Add(Me.cmdEncrypt)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSaveAs)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.txtPath)
        Me.Controls.Add(Me.lblCodingType)
        Me.Controls.Add(Me.lblPath)
        Me.Controls.Add(Me.cmdSearch)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(644, 411)
        Me.Name = "frmEncryption"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.[Show]
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmEncryption"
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
    Public WithEvents cmbCryptorCodingType As System.Windows.Forms.ComboBox
    Public WithEvents cmdLoadFile As System.Windows.Forms.Button
    Public WithEvents cmdDecrypt As System.Windows.Forms.Button
    Public WithEvents cmdEncrypt As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdSaveAs As System.Windows.Forms.Button
    Public WithEvents txtFile As System.Windows.Forms.TextBox
    Public WithEvents cmdSearch As System.Windows.Forms.Button
    Public WithEvents txtPath As System.Windows.Forms.TextBox
    Public WithEvents lblCodingType As System.Windows.Forms.Label
    Public WithEvents lblPath As System.Windows.Forms.Label
#End Region 
End Class
