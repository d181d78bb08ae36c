<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAccountAnalyser
#Region "Windows Form Designer generated code "
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAccountAnalyser))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdPeriod = New System.Windows.Forms.Button
        Me.cmdRefresh = New System.Windows.Forms.Button
        Me.lstDates = New System.Windows.Forms.ListBox
        Me.cmdClose = New System.Windows.Forms.Button
        Me.mskStartDate = New GXMask.GMask
        Me.mskEndDate = New GXMask.GMask
        Me.lblStartDate = New System.Windows.Forms.Label
        Me.lblEndDate = New System.Windows.Forms.Label
        Me.StatusBar = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.TDBGridCS = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.cmdCSAnalyse = New System.Windows.Forms.Button
        CType(Me.mskStartDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskEndDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TDBGridCS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdPeriod
        '
        Me.cmdPeriod.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPeriod.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPeriod.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPeriod.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPeriod.Image = CType(resources.GetObject("cmdPeriod.Image"), System.Drawing.Image)
        Me.cmdPeriod.Location = New System.Drawing.Point(94, 6)
        Me.cmdPeriod.Name = "cmdPeriod"
        Me.cmdPeriod.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPeriod.Size = New System.Drawing.Size(26, 26)
        Me.cmdPeriod.TabIndex = 9
        Me.cmdPeriod.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdPeriod.UseVisualStyleBackColor = True
        '
        'cmdRefresh
        '
        Me.cmdRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRefresh.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRefresh.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRefresh.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRefresh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRefresh.Location = New System.Drawing.Point(674, 5)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRefresh.Size = New System.Drawing.Size(95, 27)
        Me.cmdRefresh.TabIndex = 4
        Me.cmdRefresh.Text = "cmdRefresh"
        Me.cmdRefresh.UseVisualStyleBackColor = True
        '
        'lstDates
        '
        Me.lstDates.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstDates.BackColor = System.Drawing.SystemColors.Window
        Me.lstDates.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstDates.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstDates.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstDates.IntegralHeight = False
        Me.lstDates.Location = New System.Drawing.Point(2, 5)
        Me.lstDates.Name = "lstDates"
        Me.lstDates.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstDates.Size = New System.Drawing.Size(82, 355)
        Me.lstDates.TabIndex = 1
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(688, 375)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(81, 27)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "cmdClose"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'mskStartDate
        '
        Me.mskStartDate.BackColor = System.Drawing.SystemColors.Window
        Me.mskStartDate.BorderStyle = CType(1, Short)
        Me.mskStartDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskStartDate.FontBold = False
        Me.mskStartDate.FontSize = CType(10, Short)
        Me.mskStartDate.GEnabled = True
        Me.mskStartDate.Location = New System.Drawing.Point(187, 6)
        Me.mskStartDate.Mask = "##/##/####"
        Me.mskStartDate.MaxLength = CType(0, Short)
        Me.mskStartDate.Name = "mskStartDate"
        Me.mskStartDate.PasswordChar = ""
        Me.mskStartDate.PromptInclude = True
        Me.mskStartDate.Size = New System.Drawing.Size(109, 23)
        Me.mskStartDate.TabIndex = 5
        Me.mskStartDate.UpperLower = True
        '
        'mskEndDate
        '
        Me.mskEndDate.BackColor = System.Drawing.SystemColors.Window
        Me.mskEndDate.BorderStyle = CType(1, Short)
        Me.mskEndDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskEndDate.FontBold = False
        Me.mskEndDate.FontSize = CType(10, Short)
        Me.mskEndDate.GEnabled = True
        Me.mskEndDate.Location = New System.Drawing.Point(364, 6)
        Me.mskEndDate.Mask = "##/##/####"
        Me.mskEndDate.MaxLength = CType(0, Short)
        Me.mskEndDate.Name = "mskEndDate"
        Me.mskEndDate.PasswordChar = ""
        Me.mskEndDate.PromptInclude = True
        Me.mskEndDate.Size = New System.Drawing.Size(109, 23)
        Me.mskEndDate.TabIndex = 6
        Me.mskEndDate.UpperLower = True
        '
        'lblStartDate
        '
        Me.lblStartDate.AutoSize = True
        Me.lblStartDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblStartDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStartDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartDate.Location = New System.Drawing.Point(134, 11)
        Me.lblStartDate.Name = "lblStartDate"
        Me.lblStartDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStartDate.Size = New System.Drawing.Size(49, 16)
        Me.lblStartDate.TabIndex = 8
        Me.lblStartDate.Text = "Start : "
        '
        'lblEndDate
        '
        Me.lblEndDate.AutoSize = True
        Me.lblEndDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblEndDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEndDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndDate.Location = New System.Drawing.Point(312, 10)
        Me.lblEndDate.Name = "lblEndDate"
        Me.lblEndDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEndDate.Size = New System.Drawing.Size(38, 16)
        Me.lblEndDate.TabIndex = 7
        Me.lblEndDate.Text = "End :"
        '
        'StatusBar
        '
        Me.StatusBar.Location = New System.Drawing.Point(0, 418)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2})
        Me.StatusBar.ShowPanels = True
        Me.StatusBar.Size = New System.Drawing.Size(775, 22)
        Me.StatusBar.TabIndex = 10
        Me.StatusBar.Text = "StatusBar"
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Width = 727
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.StatusBarPanel2.Icon = CType(resources.GetObject("StatusBarPanel2.Icon"), System.Drawing.Icon)
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.Width = 31
        '
        'TDBGridCS
        '
        Me.TDBGridCS.AllowColMove = False
        Me.TDBGridCS.AllowColSelect = False
        Me.TDBGridCS.AllowFilter = False
        Me.TDBGridCS.AllowRowSelect = False
        Me.TDBGridCS.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.TDBGridCS.AllowSort = False
        Me.TDBGridCS.AllowUpdate = False
        Me.TDBGridCS.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TDBGridCS.ExtendRightColumn = True
        Me.TDBGridCS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDBGridCS.GroupByCaption = "Drag a column header here to group by that column"
        Me.TDBGridCS.Images.Add(CType(resources.GetObject("TDBGridCS.Images"), System.Drawing.Image))
        Me.TDBGridCS.Location = New System.Drawing.Point(95, 38)
        Me.TDBGridCS.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.TDBGridCS.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.TDBGridCS.Name = "TDBGridCS"
        Me.TDBGridCS.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TDBGridCS.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TDBGridCS.PreviewInfo.ZoomFactor = 75
        Me.TDBGridCS.PrintInfo.PageSettings = CType(resources.GetObject("TDBGridCS.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TDBGridCS.RowHeight = 15
        Me.TDBGridCS.Size = New System.Drawing.Size(674, 321)
        Me.TDBGridCS.TabIndex = 13
        Me.TDBGridCS.PropBag = resources.GetString("TDBGridCS.PropBag")
        '
        'cmdCSAnalyse
        '
        Me.cmdCSAnalyse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCSAnalyse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCSAnalyse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCSAnalyse.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCSAnalyse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCSAnalyse.Location = New System.Drawing.Point(551, 375)
        Me.cmdCSAnalyse.Name = "cmdCSAnalyse"
        Me.cmdCSAnalyse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCSAnalyse.Size = New System.Drawing.Size(131, 27)
        Me.cmdCSAnalyse.TabIndex = 12
        Me.cmdCSAnalyse.Text = "cmdCSAnalyse"
        Me.cmdCSAnalyse.UseVisualStyleBackColor = True
        '
        'frmAccountAnalyser
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(775, 440)
        Me.Controls.Add(Me.TDBGridCS)
        Me.Controls.Add(Me.cmdCSAnalyse)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.lblStartDate)
        Me.Controls.Add(Me.lblEndDate)
        Me.Controls.Add(Me.cmdPeriod)
        Me.Controls.Add(Me.cmdRefresh)
        Me.Controls.Add(Me.lstDates)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.mskStartDate)
        Me.Controls.Add(Me.mskEndDate)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(783, 474)
        Me.Name = "frmAccountAnalyser"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmAccountAnalyser"
        CType(Me.mskStartDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskEndDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TDBGridCS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdPeriod As System.Windows.Forms.Button
    Public WithEvents cmdRefresh As System.Windows.Forms.Button
    Public WithEvents lstDates As System.Windows.Forms.ListBox
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents mskStartDate As GXMask.GMask
    Public WithEvents mskEndDate As GXMask.GMask
    Public WithEvents lblStartDate As System.Windows.Forms.Label
    Public WithEvents lblEndDate As System.Windows.Forms.Label
    Friend WithEvents StatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Public WithEvents TDBGridCS As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents cmdCSAnalyse As System.Windows.Forms.Button
#End Region
End Class
