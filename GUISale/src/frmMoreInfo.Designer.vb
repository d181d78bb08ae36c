<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMoreInfo
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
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
    Public WithEvents GNumMoreInfo As GXMask.GMask
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdCancelOperation As System.Windows.Forms.Button
    Public WithEvents txtMultiLine As System.Windows.Forms.TextBox
    Public WithEvents GMskMoreInfo As GXMask.GMask
    Public WithEvents cmdAllOK As System.Windows.Forms.Button
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lstMoreInfo As GXListBox.GListBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMoreInfo))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GNumMoreInfo = New GXMask.GMask
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdCancelOperation = New System.Windows.Forms.Button
        Me.txtMultiLine = New System.Windows.Forms.TextBox
        Me.GMskMoreInfo = New GXMask.GMask
        Me.cmdAllOK = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.lstMoreInfo = New GXListBox.GListBox
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        CType(Me.GNumMoreInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GMskMoreInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GNumMoreInfo
        '
        Me.GNumMoreInfo.BackColor = System.Drawing.SystemColors.Window
        Me.GNumMoreInfo.BorderStyle = CType(1, Short)
        Me.GNumMoreInfo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GNumMoreInfo.FontBold = False
        Me.GNumMoreInfo.FontSize = CType(10, Short)
        Me.GNumMoreInfo.GEnabled = True
        Me.GNumMoreInfo.Location = New System.Drawing.Point(3, 32)
        Me.GNumMoreInfo.Mask = Nothing
        Me.GNumMoreInfo.MaxLength = CType(0, Short)
        Me.GNumMoreInfo.Name = "GNumMoreInfo"
        Me.GNumMoreInfo.PasswordChar = Nothing
        Me.GNumMoreInfo.PromptInclude = False
        Me.GNumMoreInfo.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.GNumMoreInfo.Size = New System.Drawing.Size(519, 23)
        Me.GNumMoreInfo.TabIndex = 9
        Me.GNumMoreInfo.UpperLower = True
        Me.GNumMoreInfo.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(298, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        Me.cmdCancel.Visible = False
        '
        'cmdCancelOperation
        '
        Me.cmdCancelOperation.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancelOperation.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancelOperation.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancelOperation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancelOperation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancelOperation.Location = New System.Drawing.Point(384, 3)
        Me.cmdCancelOperation.Name = "cmdCancelOperation"
        Me.cmdCancelOperation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancelOperation.Size = New System.Drawing.Size(135, 27)
        Me.cmdCancelOperation.TabIndex = 6
        Me.cmdCancelOperation.Text = "Annuler l'opération"
        Me.cmdCancelOperation.UseVisualStyleBackColor = True
        '
        'txtMultiLine
        '
        Me.txtMultiLine.AcceptsReturn = True
        Me.txtMultiLine.BackColor = System.Drawing.SystemColors.Window
        Me.txtMultiLine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMultiLine.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMultiLine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMultiLine.Location = New System.Drawing.Point(3, 61)
        Me.txtMultiLine.MaxLength = 0
        Me.txtMultiLine.Multiline = True
        Me.txtMultiLine.Name = "txtMultiLine"
        Me.txtMultiLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMultiLine.Size = New System.Drawing.Size(519, 129)
        Me.txtMultiLine.TabIndex = 2
        Me.txtMultiLine.Visible = False
        '
        'GMskMoreInfo
        '
        Me.GMskMoreInfo.BackColor = System.Drawing.SystemColors.Window
        Me.GMskMoreInfo.BorderStyle = CType(1, Short)
        Me.GMskMoreInfo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GMskMoreInfo.FontBold = False
        Me.GMskMoreInfo.FontSize = CType(10, Short)
        Me.GMskMoreInfo.GEnabled = True
        Me.GMskMoreInfo.Location = New System.Drawing.Point(3, 3)
        Me.GMskMoreInfo.Mask = Nothing
        Me.GMskMoreInfo.MaxLength = CType(0, Short)
        Me.GMskMoreInfo.Name = "GMskMoreInfo"
        Me.GMskMoreInfo.PasswordChar = Nothing
        Me.GMskMoreInfo.PromptInclude = False
        Me.GMskMoreInfo.Size = New System.Drawing.Size(519, 23)
        Me.GMskMoreInfo.TabIndex = 0
        Me.GMskMoreInfo.UpperLower = True
        Me.GMskMoreInfo.Visible = False
        '
        'cmdAllOK
        '
        Me.cmdAllOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAllOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAllOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAllOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAllOK.Location = New System.Drawing.Point(169, 3)
        Me.cmdAllOK.Name = "cmdAllOK"
        Me.cmdAllOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAllOK.Size = New System.Drawing.Size(123, 27)
        Me.cmdAllOK.TabIndex = 4
        Me.cmdAllOK.Text = "OK pour tous"
        Me.cmdAllOK.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(83, 3)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(80, 27)
        Me.cmdOk.TabIndex = 3
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'lstMoreInfo
        '
        Me.lstMoreInfo.ItemHeight = 16
        Me.lstMoreInfo.Location = New System.Drawing.Point(3, 196)
        Me.lstMoreInfo.Name = "lstMoreInfo"
        Me.lstMoreInfo.Size = New System.Drawing.Size(519, 132)
        Me.lstMoreInfo.TabIndex = 10
        Me.lstMoreInfo.Visible = False
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdCancelOperation)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdCancel)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdAllOK)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdOk)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(3, 334)
        Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(522, 34)
        Me.FlowLayoutPanel1.TabIndex = 11
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.Controls.Add(Me.GMskMoreInfo, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lstMoreInfo, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.txtMultiLine, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.GNumMoreInfo, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel1, 0, 4)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(525, 371)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'frmMoreInfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(532, 372)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMoreInfo"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Form1"
        CType(Me.GNumMoreInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GMskMoreInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
