Partial Class frmPaymentMoreInfo
#Region "Windows Form Designer generated code "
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
    Public WithEvents txtMultiLine As System.Windows.Forms.TextBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents picPaymentMoreINfo As System.Windows.Forms.PictureBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents GMskMoreInfo As GXMask.GMask
    Public WithEvents GNumMoreInfo As GXMask.GMask
    Friend WithEvents lstMoreInfo As GXListBox.GListBox
    Public WithEvents cmdAbort As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPaymentMoreInfo))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtMultiLine = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.picPaymentMoreINfo = New System.Windows.Forms.PictureBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GMskMoreInfo = New GXMask.GMask()
        Me.GNumMoreInfo = New GXMask.GMask()
        Me.lstMoreInfo = New GXListBox.GListBox()
        Me.cmdAbort = New System.Windows.Forms.Button()
        CType(Me.picPaymentMoreINfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GMskMoreInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GNumMoreInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtMultiLine
        '
        Me.txtMultiLine.AcceptsReturn = True
        Me.txtMultiLine.BackColor = System.Drawing.SystemColors.Window
        Me.txtMultiLine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMultiLine.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMultiLine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMultiLine.Location = New System.Drawing.Point(12, 39)
        Me.txtMultiLine.MaxLength = 0
        Me.txtMultiLine.Multiline = True
        Me.txtMultiLine.Name = "txtMultiLine"
        Me.txtMultiLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMultiLine.Size = New System.Drawing.Size(556, 28)
        Me.txtMultiLine.TabIndex = 0
        Me.txtMultiLine.Visible = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(261, 230)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'picPaymentMoreINfo
        '
        Me.picPaymentMoreINfo.BackColor = System.Drawing.SystemColors.Control
        Me.picPaymentMoreINfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.picPaymentMoreINfo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picPaymentMoreINfo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picPaymentMoreINfo.Image = CType(resources.GetObject("picPaymentMoreINfo.Image"), System.Drawing.Image)
        Me.picPaymentMoreINfo.Location = New System.Drawing.Point(536, 1)
        Me.picPaymentMoreINfo.Name = "picPaymentMoreINfo"
        Me.picPaymentMoreINfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picPaymentMoreINfo.Size = New System.Drawing.Size(32, 32)
        Me.picPaymentMoreINfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picPaymentMoreINfo.TabIndex = 1
        Me.picPaymentMoreINfo.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(347, 230)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GMskMoreInfo
        '
        Me.GMskMoreInfo.BackColor = System.Drawing.SystemColors.Window
        Me.GMskMoreInfo.BorderStyle = CType(1, Short)
        Me.GMskMoreInfo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GMskMoreInfo.FontBold = False
        Me.GMskMoreInfo.FontSize = CType(10, Short)
        Me.GMskMoreInfo.GEnabled = True
        Me.GMskMoreInfo.Location = New System.Drawing.Point(48, 39)
        Me.GMskMoreInfo.Mask = Nothing
        Me.GMskMoreInfo.MaxLength = CType(0, Short)
        Me.GMskMoreInfo.Name = "GMskMoreInfo"
        Me.GMskMoreInfo.PasswordChar = ""
        Me.GMskMoreInfo.PromptInclude = False
        Me.GMskMoreInfo.Size = New System.Drawing.Size(489, 23)
        Me.GMskMoreInfo.TabIndex = 3
        Me.GMskMoreInfo.UpperLower = True
        Me.GMskMoreInfo.Visible = False
        '
        'GNumMoreInfo
        '
        Me.GNumMoreInfo.BackColor = System.Drawing.SystemColors.Window
        Me.GNumMoreInfo.BorderStyle = CType(1, Short)
        Me.GNumMoreInfo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GNumMoreInfo.FontBold = False
        Me.GNumMoreInfo.FontSize = CType(10, Short)
        Me.GNumMoreInfo.GEnabled = True
        Me.GNumMoreInfo.Location = New System.Drawing.Point(12, 44)
        Me.GNumMoreInfo.Mask = Nothing
        Me.GNumMoreInfo.MaxLength = CType(0, Short)
        Me.GNumMoreInfo.Name = "GNumMoreInfo"
        Me.GNumMoreInfo.PasswordChar = ""
        Me.GNumMoreInfo.PromptInclude = False
        Me.GNumMoreInfo.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.GNumMoreInfo.Size = New System.Drawing.Size(556, 23)
        Me.GNumMoreInfo.TabIndex = 1
        Me.GNumMoreInfo.UpperLower = True
        Me.GNumMoreInfo.Visible = False
        '
        'lstMoreInfo
        '
        Me.lstMoreInfo.ItemHeight = 16
        Me.lstMoreInfo.Location = New System.Drawing.Point(12, 77)
        Me.lstMoreInfo.Name = "lstMoreInfo"
        Me.lstMoreInfo.Size = New System.Drawing.Size(556, 132)
        Me.lstMoreInfo.TabIndex = 2
        Me.lstMoreInfo.Visible = False
        '
        'cmdAbort
        '
        Me.cmdAbort.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAbort.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAbort.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.cmdAbort.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAbort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAbort.Location = New System.Drawing.Point(433, 230)
        Me.cmdAbort.Name = "cmdAbort"
        Me.cmdAbort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAbort.Size = New System.Drawing.Size(135, 27)
        Me.cmdAbort.TabIndex = 5
        Me.cmdAbort.Text = "cmdAbort"
        Me.cmdAbort.UseVisualStyleBackColor = True
        '
        'frmPaymentMoreInfo
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(580, 269)
        Me.ControlBox = False
        Me.Controls.Add(Me.lstMoreInfo)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.picPaymentMoreINfo)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.GNumMoreInfo)
        Me.Controls.Add(Me.txtMultiLine)
        Me.Controls.Add(Me.GMskMoreInfo)
        Me.Controls.Add(Me.cmdAbort)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(319, 325)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPaymentMoreInfo"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmPaymentMoreInfo"
        CType(Me.picPaymentMoreINfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GMskMoreInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GNumMoreInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
