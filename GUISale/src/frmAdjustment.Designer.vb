<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdjustment
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdjustment))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCreateEmpty = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdChange = New System.Windows.Forms.Button
        Me.chkInit = New System.Windows.Forms.CheckBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.fpCalendar1 = New AxCalObjXLib.AxfpCalendar
        Me.List = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        CType(Me.fpCalendar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.List, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCreateEmpty
        '
        Me.cmdCreateEmpty.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCreateEmpty.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCreateEmpty.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCreateEmpty.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCreateEmpty.Location = New System.Drawing.Point(307, 467)
        Me.cmdCreateEmpty.Name = "cmdCreateEmpty"
        Me.cmdCreateEmpty.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCreateEmpty.Size = New System.Drawing.Size(163, 27)
        Me.cmdCreateEmpty.TabIndex = 7
        Me.cmdCreateEmpty.Text = "cmdCreateEmpty"
        Me.cmdCreateEmpty.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(562, 467)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 6
        Me.cmdHelp.Text = "cmdHelp"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdChange
        '
        Me.cmdChange.BackColor = System.Drawing.SystemColors.Control
        Me.cmdChange.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdChange.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdChange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdChange.Location = New System.Drawing.Point(94, 467)
        Me.cmdChange.Name = "cmdChange"
        Me.cmdChange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdChange.Size = New System.Drawing.Size(207, 27)
        Me.cmdChange.TabIndex = 4
        Me.cmdChange.Text = "cmdChange"
        Me.cmdChange.UseVisualStyleBackColor = True
        '
        'chkInit
        '
        Me.chkInit.BackColor = System.Drawing.SystemColors.Control
        Me.chkInit.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkInit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkInit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkInit.Location = New System.Drawing.Point(9, 440)
        Me.chkInit.Name = "chkInit"
        Me.chkInit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkInit.Size = New System.Drawing.Size(226, 21)
        Me.chkInit.TabIndex = 2
        Me.chkInit.Text = " Restituer la position initiale"
        Me.chkInit.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(8, 467)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(476, 467)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'fpCalendar1
        '
        Me.fpCalendar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.fpCalendar1.Location = New System.Drawing.Point(8, 8)
        Me.fpCalendar1.Name = "fpCalendar1"
        Me.fpCalendar1.OcxState = CType(resources.GetObject("fpCalendar1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.fpCalendar1.Size = New System.Drawing.Size(634, 287)
        Me.fpCalendar1.TabIndex = 8
        '
        'List
        '
        Me.List.AllowColMove = False
        Me.List.AllowColSelect = False
        Me.List.AllowFilter = False
        Me.List.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.List.AllowSort = False
        Me.List.AllowUpdate = False
        Me.List.CaptionHeight = 17
        Me.List.ExtendRightColumn = True
        Me.List.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.List.GroupByCaption = "Drag a column header here to group by that column"
        Me.List.Images.Add(CType(resources.GetObject("List.Images"), System.Drawing.Image))
        Me.List.Location = New System.Drawing.Point(8, 307)
        Me.List.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.List.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.List.Name = "List"
        Me.List.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.List.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.List.PreviewInfo.ZoomFactor = 75
        Me.List.PrintInfo.PageSettings = CType(resources.GetObject("List.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.List.RecordSelectors = False
        Me.List.RowHeight = 15
        Me.List.Size = New System.Drawing.Size(634, 120)
        Me.List.TabIndex = 9
        Me.List.PropBag = resources.GetString("List.PropBag")
        '
        'frmAdjustment
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.ClientSize = New System.Drawing.Size(649, 505)
        Me.Controls.Add(Me.List)
        Me.Controls.Add(Me.fpCalendar1)
        Me.Controls.Add(Me.cmdCreateEmpty)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdChange)
        Me.Controls.Add(Me.chkInit)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 32)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdjustment"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmAdjustment"
        CType(Me.fpCalendar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.List, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

End Sub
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
	Public WithEvents cmdCreateEmpty As System.Windows.Forms.Button
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents cmdChange As System.Windows.Forms.Button
	Public WithEvents chkInit As System.Windows.Forms.CheckBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents fpCalendar1 As AxCalObjXLib.AxfpCalendar
    Friend WithEvents List As C1.Win.C1TrueDBGrid.C1TrueDBGrid
#End Region
End Class
