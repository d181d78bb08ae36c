<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLinkTicket
#Region "Windows Form Designer generated code "
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLinkTicket))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.fraAmount = New System.Windows.Forms.GroupBox()
		Me.lblTotalSupp = New System.Windows.Forms.Label()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdOk = New System.Windows.Forms.Button()
		Me.TDBGridLinkTicket = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
		Me.picLinkTicket = New System.Windows.Forms.PictureBox()
		Me.fraAmount.SuspendLayout()
		CType(Me.TDBGridLinkTicket, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picLinkTicket, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.fraAmount.BackColor = System.Drawing.SystemColors.Control
		Me.fraAmount.Controls.Add(Me.lblTotalSupp)
		Me.fraAmount.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraAmount.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraAmount.Location = New System.Drawing.Point(640, 4)
		Me.fraAmount.Name = "fraAmount"
		Me.fraAmount.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraAmount.Size = New System.Drawing.Size(141, 53)
		Me.fraAmount.TabIndex = 3
		Me.fraAmount.TabStop = False
		Me.fraAmount.Text = "Montant vente"
		Me.lblTotalSupp.BackColor = System.Drawing.SystemColors.Control
		Me.lblTotalSupp.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTotalSupp.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTotalSupp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTotalSupp.Location = New System.Drawing.Point(8, 26)
		Me.lblTotalSupp.Name = "lblTotalSupp"
		Me.lblTotalSupp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTotalSupp.Size = New System.Drawing.Size(128, 18)
		Me.lblTotalSupp.TabIndex = 4
		Me.lblTotalSupp.Text = "0,00 FRF"
		Me.lblTotalSupp.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(640, 247)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(141, 27)
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Text = "&Annuler la vente"
		Me.cmdCancel.UseVisualStyleBackColor = True
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Location = New System.Drawing.Point(554, 247)
		Me.cmdOk.Name = "cmdOk"
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.Size = New System.Drawing.Size(80, 27)
		Me.cmdOk.TabIndex = 0
		Me.cmdOk.Text = "&OK"
		Me.cmdOk.UseVisualStyleBackColor = True
		Me.TDBGridLinkTicket.AllowColMove = False
		Me.TDBGridLinkTicket.AllowColSelect = False
		Me.TDBGridLinkTicket.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
		Me.TDBGridLinkTicket.AllowSort = False
		Me.TDBGridLinkTicket.CaptionHeight = 17
		Me.TDBGridLinkTicket.ExtendRightColumn = True
		Me.TDBGridLinkTicket.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TDBGridLinkTicket.GroupByCaption = "Drag a column header here to group by that column"
		Me.TDBGridLinkTicket.Images.Add(CType(resources.GetObject("TDBGridLinkTicket.Images"), System.Drawing.Image))
		Me.TDBGridLinkTicket.Location = New System.Drawing.Point(8, 66)
		Me.TDBGridLinkTicket.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
		Me.TDBGridLinkTicket.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
		Me.TDBGridLinkTicket.Name = "TDBGridLinkTicket"
		Me.TDBGridLinkTicket.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.TDBGridLinkTicket.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.TDBGridLinkTicket.PreviewInfo.ZoomFactor = 75.0R
		Me.TDBGridLinkTicket.PrintInfo.PageSettings = CType(resources.GetObject("TDBGridLinkTicket.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.TDBGridLinkTicket.RowHeight = 15
		Me.TDBGridLinkTicket.Size = New System.Drawing.Size(772, 158)
		Me.TDBGridLinkTicket.TabAction = C1.Win.C1TrueDBGrid.TabActionEnum.ColumnNavigation
		Me.TDBGridLinkTicket.TabIndex = 5
		Me.TDBGridLinkTicket.PropBag = resources.GetString("TDBGridLinkTicket.PropBag")
		Me.picLinkTicket.BackColor = System.Drawing.SystemColors.Control
		Me.picLinkTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.picLinkTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picLinkTicket.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picLinkTicket.Image = CType(resources.GetObject("picLinkTicket.Image"), System.Drawing.Image)
		Me.picLinkTicket.Location = New System.Drawing.Point(34, 16)
		Me.picLinkTicket.Name = "picLinkTicket"
		Me.picLinkTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picLinkTicket.Size = New System.Drawing.Size(32, 32)
		Me.picLinkTicket.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picLinkTicket.TabIndex = 6
		Me.picLinkTicket.TabStop = False
		Me.AcceptButton = Me.cmdOk
		Me.AutoScaleBaseSize = New System.Drawing.Size(8, 15)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(792, 286)
		Me.ControlBox = False
		Me.Controls.Add(Me.picLinkTicket)
		Me.Controls.Add(Me.fraAmount)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOk)
		Me.Controls.Add(Me.TDBGridLinkTicket)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmLinkTicket"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Titres liés optionnels"
		Me.fraAmount.ResumeLayout(False)
		CType(Me.TDBGridLinkTicket, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picLinkTicket, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents lblTotalSupp As System.Windows.Forms.Label
	Public WithEvents fraAmount As System.Windows.Forms.GroupBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents picLinkTicket As System.Windows.Forms.PictureBox
	Public WithEvents TDBGridLinkTicket As C1.Win.C1TrueDBGrid.C1TrueDBGrid
#End Region 
End Class
