<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStock
#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStock))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.SSTabPaper = New System.Windows.Forms.TabControl()
        Me._SSTabPaper_TabPage0 = New System.Windows.Forms.TabPage()
        Me.lblPaper = New System.Windows.Forms.Label()
        Me.CboPaper = New System.Windows.Forms.ComboBox()
        Me.FraStock = New System.Windows.Forms.GroupBox()
        Me.CmdNew = New System.Windows.Forms.Button()
        Me.CmdDelete = New System.Windows.Forms.Button()
        Me.List = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me._SSTabPaper_TabPage1 = New System.Windows.Forms.TabPage()
        Me.CboPaperS = New System.Windows.Forms.ComboBox()
        Me.FraAppro = New System.Windows.Forms.GroupBox()
        Me.CmndAddPap = New System.Windows.Forms.Button()
        Me.CmndDelPap = New System.Windows.Forms.Button()
        Me.TDBStock = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.LblPaperS = New System.Windows.Forms.Label()
        Me.picStock = New System.Windows.Forms.PictureBox()
        Me.SSTabPaper.SuspendLayout()
        Me._SSTabPaper_TabPage0.SuspendLayout()
        Me.FraStock.SuspendLayout()
        CType(Me.List, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTabPaper_TabPage1.SuspendLayout()
        Me.FraAppro.SuspendLayout()
        CType(Me.TDBStock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picStock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(381, 351)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 10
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
        Me.cmdCancel.Location = New System.Drawing.Point(467, 351)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "&Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(553, 351)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 8
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'SSTabPaper
        '
        Me.SSTabPaper.Controls.Add(Me._SSTabPaper_TabPage0)
        Me.SSTabPaper.Controls.Add(Me._SSTabPaper_TabPage1)
        Me.SSTabPaper.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTabPaper.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTabPaper.Location = New System.Drawing.Point(12, 48)
        Me.SSTabPaper.Name = "SSTabPaper"
        Me.SSTabPaper.SelectedIndex = 0
        Me.SSTabPaper.Size = New System.Drawing.Size(625, 286)
        Me.SSTabPaper.TabIndex = 1
        '
        '_SSTabPaper_TabPage0
        '
        Me._SSTabPaper_TabPage0.Controls.Add(Me.lblPaper)
        Me._SSTabPaper_TabPage0.Controls.Add(Me.CboPaper)
        Me._SSTabPaper_TabPage0.Controls.Add(Me.FraStock)
        Me._SSTabPaper_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTabPaper_TabPage0.Name = "_SSTabPaper_TabPage0"
        Me._SSTabPaper_TabPage0.Size = New System.Drawing.Size(617, 260)
        Me._SSTabPaper_TabPage0.TabIndex = 0
        Me._SSTabPaper_TabPage0.Text = "Tab 0"
        '
        'lblPaper
        '
        Me.lblPaper.AutoSize = True
        Me.lblPaper.BackColor = System.Drawing.SystemColors.Control
        Me.lblPaper.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPaper.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPaper.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPaper.Location = New System.Drawing.Point(56, 19)
        Me.lblPaper.Name = "lblPaper"
        Me.lblPaper.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPaper.Size = New System.Drawing.Size(53, 16)
        Me.lblPaper.TabIndex = 2
        Me.lblPaper.Text = "Papier :"
        '
        'CboPaper
        '
        Me.CboPaper.BackColor = System.Drawing.SystemColors.Window
        Me.CboPaper.Cursor = System.Windows.Forms.Cursors.Default
        Me.CboPaper.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboPaper.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CboPaper.Location = New System.Drawing.Point(133, 15)
        Me.CboPaper.Name = "CboPaper"
        Me.CboPaper.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CboPaper.Size = New System.Drawing.Size(369, 24)
        Me.CboPaper.TabIndex = 3
        '
        'FraStock
        '
        Me.FraStock.BackColor = System.Drawing.SystemColors.Control
        Me.FraStock.Controls.Add(Me.CmdNew)
        Me.FraStock.Controls.Add(Me.CmdDelete)
        Me.FraStock.Controls.Add(Me.List)
        Me.FraStock.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraStock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraStock.Location = New System.Drawing.Point(13, 45)
        Me.FraStock.Name = "FraStock"
        Me.FraStock.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraStock.Size = New System.Drawing.Size(592, 194)
        Me.FraStock.TabIndex = 4
        Me.FraStock.TabStop = False
        Me.FraStock.Text = "Frame1"
        '
        'CmdNew
        '
        Me.CmdNew.BackColor = System.Drawing.SystemColors.Control
        Me.CmdNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdNew.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdNew.Location = New System.Drawing.Point(370, 156)
        Me.CmdNew.Name = "CmdNew"
        Me.CmdNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdNew.Size = New System.Drawing.Size(100, 27)
        Me.CmdNew.TabIndex = 6
        Me.CmdNew.Text = "&Nouveau"
        Me.CmdNew.UseVisualStyleBackColor = True
        '
        'CmdDelete
        '
        Me.CmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.CmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdDelete.Location = New System.Drawing.Point(476, 156)
        Me.CmdDelete.Name = "CmdDelete"
        Me.CmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdDelete.Size = New System.Drawing.Size(100, 27)
        Me.CmdDelete.TabIndex = 5
        Me.CmdDelete.Text = "&Supprimer"
        Me.CmdDelete.UseVisualStyleBackColor = True
        '
        'List
        '
        Me.List.AllowColMove = False
        Me.List.AllowColSelect = False
        Me.List.AllowRowSelect = False
        Me.List.CaptionHeight = 17
        Me.List.ExtendRightColumn = True
        Me.List.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.List.GroupByCaption = "Drag a column header here to group by that column"
        Me.List.Images.Add(CType(resources.GetObject("List.Images"), System.Drawing.Image))
        Me.List.Location = New System.Drawing.Point(16, 24)
        Me.List.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
        Me.List.Name = "List"
        Me.List.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.List.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.List.PreviewInfo.ZoomFactor = 75
        Me.List.PrintInfo.PageSettings = CType(resources.GetObject("List.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.List.RowHeight = 15
        Me.List.Size = New System.Drawing.Size(560, 120)
        Me.List.TabIndex = 7
        Me.List.PropBag = resources.GetString("List.PropBag")
        '
        '_SSTabPaper_TabPage1
        '
        Me._SSTabPaper_TabPage1.Controls.Add(Me.CboPaperS)
        Me._SSTabPaper_TabPage1.Controls.Add(Me.FraAppro)
        Me._SSTabPaper_TabPage1.Controls.Add(Me.LblPaperS)
        Me._SSTabPaper_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTabPaper_TabPage1.Name = "_SSTabPaper_TabPage1"
        Me._SSTabPaper_TabPage1.Size = New System.Drawing.Size(617, 260)
        Me._SSTabPaper_TabPage1.TabIndex = 1
        Me._SSTabPaper_TabPage1.Text = "Tab 1"
        '
        'CboPaperS
        '
        Me.CboPaperS.BackColor = System.Drawing.SystemColors.Window
        Me.CboPaperS.Cursor = System.Windows.Forms.Cursors.Default
        Me.CboPaperS.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboPaperS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CboPaperS.Location = New System.Drawing.Point(153, 15)
        Me.CboPaperS.Name = "CboPaperS"
        Me.CboPaperS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CboPaperS.Size = New System.Drawing.Size(369, 24)
        Me.CboPaperS.TabIndex = 15
        '
        'FraAppro
        '
        Me.FraAppro.BackColor = System.Drawing.SystemColors.Control
        Me.FraAppro.Controls.Add(Me.CmndAddPap)
        Me.FraAppro.Controls.Add(Me.CmndDelPap)
        Me.FraAppro.Controls.Add(Me.TDBStock)
        Me.FraAppro.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraAppro.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraAppro.Location = New System.Drawing.Point(13, 45)
        Me.FraAppro.Name = "FraAppro"
        Me.FraAppro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraAppro.Size = New System.Drawing.Size(592, 199)
        Me.FraAppro.TabIndex = 12
        Me.FraAppro.TabStop = False
        Me.FraAppro.Text = "Stock"
        '
        'CmndAddPap
        '
        Me.CmndAddPap.BackColor = System.Drawing.SystemColors.Control
        Me.CmndAddPap.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmndAddPap.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmndAddPap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmndAddPap.Location = New System.Drawing.Point(352, 159)
        Me.CmndAddPap.Name = "CmndAddPap"
        Me.CmndAddPap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmndAddPap.Size = New System.Drawing.Size(100, 27)
        Me.CmndAddPap.TabIndex = 11
        Me.CmndAddPap.Text = "Ajout"
        Me.CmndAddPap.UseVisualStyleBackColor = True
        '
        'CmndDelPap
        '
        Me.CmndDelPap.BackColor = System.Drawing.SystemColors.Control
        Me.CmndDelPap.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmndDelPap.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmndDelPap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmndDelPap.Location = New System.Drawing.Point(460, 159)
        Me.CmndDelPap.Name = "CmndDelPap"
        Me.CmndDelPap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmndDelPap.Size = New System.Drawing.Size(100, 27)
        Me.CmndDelPap.TabIndex = 13
        Me.CmndDelPap.Text = "Suppr"
        Me.CmndDelPap.UseVisualStyleBackColor = True
        '
        'TDBStock
        '
        Me.TDBStock.AllowColMove = False
        Me.TDBStock.CaptionHeight = 17
        Me.TDBStock.ExtendRightColumn = True
        Me.TDBStock.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDBStock.GroupByCaption = "Drag a column header here to group by that column"
        Me.TDBStock.Images.Add(CType(resources.GetObject("TDBStock.Images"), System.Drawing.Image))
        Me.TDBStock.Location = New System.Drawing.Point(40, 21)
        Me.TDBStock.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
        Me.TDBStock.Name = "TDBStock"
        Me.TDBStock.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TDBStock.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TDBStock.PreviewInfo.ZoomFactor = 75
        Me.TDBStock.PrintInfo.PageSettings = CType(resources.GetObject("TDBStock.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TDBStock.RowHeight = 15
        Me.TDBStock.Size = New System.Drawing.Size(520, 115)
        Me.TDBStock.TabIndex = 16
        Me.TDBStock.PropBag = resources.GetString("TDBStock.PropBag")
        '
        'LblPaperS
        '
        Me.LblPaperS.AutoSize = True
        Me.LblPaperS.BackColor = System.Drawing.SystemColors.Control
        Me.LblPaperS.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblPaperS.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPaperS.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblPaperS.Location = New System.Drawing.Point(26, 19)
        Me.LblPaperS.Name = "LblPaperS"
        Me.LblPaperS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblPaperS.Size = New System.Drawing.Size(53, 16)
        Me.LblPaperS.TabIndex = 14
        Me.LblPaperS.Text = "Papier :"
        '
        'picStock
        '
        Me.picStock.BackColor = System.Drawing.SystemColors.Control
        Me.picStock.Cursor = System.Windows.Forms.Cursors.Default
        Me.picStock.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picStock.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picStock.Image = CType(resources.GetObject("picStock.Image"), System.Drawing.Image)
        Me.picStock.Location = New System.Drawing.Point(601, 10)
        Me.picStock.Name = "picStock"
        Me.picStock.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picStock.Size = New System.Drawing.Size(32, 32)
        Me.picStock.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picStock.TabIndex = 15
        Me.picStock.TabStop = False
        '
        'frmStock
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(648, 387)
        Me.Controls.Add(Me.picStock)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.SSTabPaper)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStock"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gestion de stock"
        Me.SSTabPaper.ResumeLayout(False)
        Me._SSTabPaper_TabPage0.ResumeLayout(False)
        Me._SSTabPaper_TabPage0.PerformLayout()
        Me.FraStock.ResumeLayout(False)
        CType(Me.List, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTabPaper_TabPage1.ResumeLayout(False)
        Me._SSTabPaper_TabPage1.PerformLayout()
        Me.FraAppro.ResumeLayout(False)
        CType(Me.TDBStock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picStock, System.ComponentModel.ISupportInitialize).EndInit()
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
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents lblPaper As System.Windows.Forms.Label
    Public WithEvents CboPaper As System.Windows.Forms.ComboBox
    Public WithEvents CmdNew As System.Windows.Forms.Button
    Public WithEvents CmdDelete As System.Windows.Forms.Button
    Public WithEvents List As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents FraStock As System.Windows.Forms.GroupBox
    Public WithEvents _SSTabPaper_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents CboPaperS As System.Windows.Forms.ComboBox
    Public WithEvents CmndAddPap As System.Windows.Forms.Button
    Public WithEvents CmndDelPap As System.Windows.Forms.Button
    Public WithEvents TDBStock As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents FraAppro As System.Windows.Forms.GroupBox
    Public WithEvents LblPaperS As System.Windows.Forms.Label
    Public WithEvents _SSTabPaper_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents picStock As System.Windows.Forms.PictureBox
    Public WithEvents SSTabPaper As System.Windows.Forms.TabControl
#End Region 
End Class
