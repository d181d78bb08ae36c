<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDBConfig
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
	Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmbDBType As System.Windows.Forms.ComboBox
	Public WithEvents cmdTransfert As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdDBPhotoPath As System.Windows.Forms.Button
	Public WithEvents txtDBPhotoPath As System.Windows.Forms.TextBox
	Public WithEvents lblDBPhotoPath As System.Windows.Forms.Label
    Public WithEvents fraDBPotoPath As System.Windows.Forms.Panel
    Public WithEvents cmdDBLocation As System.Windows.Forms.Button
	Public WithEvents txtDBLocation As System.Windows.Forms.TextBox
	Public WithEvents lblDBLocation As System.Windows.Forms.Label
    Public WithEvents fraDBName As System.Windows.Forms.Panel
	Public WithEvents lblDSN As System.Windows.Forms.Label
	Public WithEvents lblDBType As System.Windows.Forms.Label
	Public WithEvents lblDSNName As System.Windows.Forms.Label
	Friend WithEvents FlowLayoutPanelButtons As System.Windows.Forms.FlowLayoutPanel
	Public WithEvents fraBackupLocation As System.Windows.Forms.Panel
	Public WithEvents cmdBackupLocation As System.Windows.Forms.Button
	Public WithEvents txtBackupLocation As System.Windows.Forms.TextBox
	Public WithEvents lblBackupLocation As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents picMain As System.Windows.Forms.PictureBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDBConfig))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmbDBType = New System.Windows.Forms.ComboBox()
        Me.cmdTransfert = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.fraDBPotoPath = New System.Windows.Forms.Panel()
        Me.cmdDBPhotoPath = New System.Windows.Forms.Button()
        Me.txtDBPhotoPath = New System.Windows.Forms.TextBox()
        Me.lblDBPhotoPath = New System.Windows.Forms.Label()
        Me.fraDBName = New System.Windows.Forms.Panel()
        Me.cmdDBLocation = New System.Windows.Forms.Button()
        Me.txtDBLocation = New System.Windows.Forms.TextBox()
        Me.lblDBLocation = New System.Windows.Forms.Label()
        Me.lblDSN = New System.Windows.Forms.Label()
        Me.lblDBType = New System.Windows.Forms.Label()
        Me.lblDSNName = New System.Windows.Forms.Label()
        Me.FlowLayoutPanelButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.fraBackupLocation = New System.Windows.Forms.Panel()
        Me.cmdBackupLocation = New System.Windows.Forms.Button()
        Me.txtBackupLocation = New System.Windows.Forms.TextBox()
        Me.lblBackupLocation = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.picMain = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.fraDBPotoPath.SuspendLayout()
        Me.fraDBName.SuspendLayout()
        Me.FlowLayoutPanelButtons.SuspendLayout()
        Me.fraBackupLocation.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.picMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(318, 3)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(101, 27)
        Me.cmdDelete.TabIndex = 13
        Me.cmdDelete.Text = "cmdDelete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmbDBType
        '
        Me.cmbDBType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDBType.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDBType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDBType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDBType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDBType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDBType.Items.AddRange(New Object() {"MS Access", "SQL Server"})
        Me.cmbDBType.Location = New System.Drawing.Point(203, 31)
        Me.cmbDBType.Name = "cmbDBType"
        Me.cmbDBType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDBType.Size = New System.Drawing.Size(350, 24)
        Me.cmbDBType.TabIndex = 4
        '
        'cmdTransfert
        '
        Me.cmdTransfert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdTransfert.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTransfert.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTransfert.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTransfert.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTransfert.Location = New System.Drawing.Point(425, 3)
        Me.cmdTransfert.Name = "cmdTransfert"
        Me.cmdTransfert.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTransfert.Size = New System.Drawing.Size(101, 27)
        Me.cmdTransfert.TabIndex = 14
        Me.cmdTransfert.Text = "cmdTransfert"
        Me.cmdTransfert.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(532, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(98, 27)
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'fraDBPotoPath
        '
        Me.fraDBPotoPath.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fraDBPotoPath.Controls.Add(Me.cmdDBPhotoPath)
        Me.fraDBPotoPath.Controls.Add(Me.txtDBPhotoPath)
        Me.fraDBPotoPath.Controls.Add(Me.lblDBPhotoPath)
        Me.fraDBPotoPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraDBPotoPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraDBPotoPath.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDBPotoPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraDBPotoPath.Location = New System.Drawing.Point(3, 97)
        Me.fraDBPotoPath.Name = "fraDBPotoPath"
        Me.fraDBPotoPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDBPotoPath.Size = New System.Drawing.Size(595, 25)
        Me.fraDBPotoPath.TabIndex = 9
        Me.fraDBPotoPath.Text = "Frame1"
        Me.fraDBPotoPath.Visible = False
        '
        'cmdDBPhotoPath
        '
        Me.cmdDBPhotoPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDBPhotoPath.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDBPhotoPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDBPhotoPath.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDBPhotoPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDBPhotoPath.Location = New System.Drawing.Point(559, 2)
        Me.cmdDBPhotoPath.Name = "cmdDBPhotoPath"
        Me.cmdDBPhotoPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDBPhotoPath.Size = New System.Drawing.Size(33, 23)
        Me.cmdDBPhotoPath.TabIndex = 12
        Me.cmdDBPhotoPath.Text = "..."
        Me.cmdDBPhotoPath.UseVisualStyleBackColor = True
        '
        'txtDBPhotoPath
        '
        Me.txtDBPhotoPath.AcceptsReturn = True
        Me.txtDBPhotoPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDBPhotoPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtDBPhotoPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDBPhotoPath.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDBPhotoPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDBPhotoPath.Location = New System.Drawing.Point(203, 0)
        Me.txtDBPhotoPath.MaxLength = 0
        Me.txtDBPhotoPath.Name = "txtDBPhotoPath"
        Me.txtDBPhotoPath.ReadOnly = True
        Me.txtDBPhotoPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDBPhotoPath.Size = New System.Drawing.Size(350, 23)
        Me.txtDBPhotoPath.TabIndex = 11
        Me.txtDBPhotoPath.Text = "txtDBPhotoPath"
        '
        'lblDBPhotoPath
        '
        Me.lblDBPhotoPath.BackColor = System.Drawing.SystemColors.Control
        Me.lblDBPhotoPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDBPhotoPath.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDBPhotoPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDBPhotoPath.Location = New System.Drawing.Point(1, 2)
        Me.lblDBPhotoPath.Name = "lblDBPhotoPath"
        Me.lblDBPhotoPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDBPhotoPath.Size = New System.Drawing.Size(105, 21)
        Me.lblDBPhotoPath.TabIndex = 10
        Me.lblDBPhotoPath.Text = "lblDBPhotoPath"
        '
        'fraDBName
        '
        Me.fraDBName.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fraDBName.Controls.Add(Me.cmdDBLocation)
        Me.fraDBName.Controls.Add(Me.txtDBLocation)
        Me.fraDBName.Controls.Add(Me.lblDBLocation)
        Me.fraDBName.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraDBName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraDBName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDBName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraDBName.Location = New System.Drawing.Point(3, 67)
        Me.fraDBName.Name = "fraDBName"
        Me.fraDBName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDBName.Size = New System.Drawing.Size(595, 24)
        Me.fraDBName.TabIndex = 5
        Me.fraDBName.Text = "Frame1"
        '
        'cmdDBLocation
        '
        Me.cmdDBLocation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDBLocation.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDBLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDBLocation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDBLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDBLocation.Location = New System.Drawing.Point(559, 0)
        Me.cmdDBLocation.Name = "cmdDBLocation"
        Me.cmdDBLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDBLocation.Size = New System.Drawing.Size(33, 23)
        Me.cmdDBLocation.TabIndex = 8
        Me.cmdDBLocation.Text = "..."
        Me.cmdDBLocation.UseVisualStyleBackColor = True
        '
        'txtDBLocation
        '
        Me.txtDBLocation.AcceptsReturn = True
        Me.txtDBLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDBLocation.BackColor = System.Drawing.SystemColors.Window
        Me.txtDBLocation.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDBLocation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDBLocation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDBLocation.Location = New System.Drawing.Point(203, 1)
        Me.txtDBLocation.MaxLength = 0
        Me.txtDBLocation.Name = "txtDBLocation"
        Me.txtDBLocation.ReadOnly = True
        Me.txtDBLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDBLocation.Size = New System.Drawing.Size(350, 23)
        Me.txtDBLocation.TabIndex = 7
        Me.txtDBLocation.Text = "txtDBLocation"
        '
        'lblDBLocation
        '
        Me.lblDBLocation.BackColor = System.Drawing.SystemColors.Control
        Me.lblDBLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDBLocation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDBLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDBLocation.Location = New System.Drawing.Point(1, 4)
        Me.lblDBLocation.Name = "lblDBLocation"
        Me.lblDBLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDBLocation.Size = New System.Drawing.Size(109, 16)
        Me.lblDBLocation.TabIndex = 6
        Me.lblDBLocation.Text = "lblDBLocation :"
        '
        'lblDSN
        '
        Me.lblDSN.BackColor = System.Drawing.SystemColors.Control
        Me.lblDSN.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDSN.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDSN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDSN.Location = New System.Drawing.Point(1, 7)
        Me.lblDSN.Name = "lblDSN"
        Me.lblDSN.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDSN.Size = New System.Drawing.Size(101, 19)
        Me.lblDSN.TabIndex = 1
        Me.lblDSN.Text = "lblDSN :"
        '
        'lblDBType
        '
        Me.lblDBType.BackColor = System.Drawing.SystemColors.Control
        Me.lblDBType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDBType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDBType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDBType.Location = New System.Drawing.Point(1, 35)
        Me.lblDBType.Name = "lblDBType"
        Me.lblDBType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDBType.Size = New System.Drawing.Size(102, 16)
        Me.lblDBType.TabIndex = 3
        Me.lblDBType.Text = "lblDBType :"
        '
        'lblDSNName
        '
        Me.lblDSNName.BackColor = System.Drawing.SystemColors.Control
        Me.lblDSNName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDSNName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDSNName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDSNName.Location = New System.Drawing.Point(200, 7)
        Me.lblDSNName.Name = "lblDSNName"
        Me.lblDSNName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDSNName.Size = New System.Drawing.Size(144, 19)
        Me.lblDSNName.TabIndex = 2
        Me.lblDSNName.Text = "lblDSNName"
        '
        'FlowLayoutPanelButtons
        '
        Me.FlowLayoutPanelButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanelButtons.Controls.Add(Me.cmdCancel)
        Me.FlowLayoutPanelButtons.Controls.Add(Me.cmdTransfert)
        Me.FlowLayoutPanelButtons.Controls.Add(Me.cmdDelete)
        Me.FlowLayoutPanelButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanelButtons.Location = New System.Drawing.Point(-24, 176)
        Me.FlowLayoutPanelButtons.Name = "FlowLayoutPanelButtons"
        Me.FlowLayoutPanelButtons.Size = New System.Drawing.Size(633, 33)
        Me.FlowLayoutPanelButtons.TabIndex = 19
        '
        'fraBackupLocation
        '
        Me.fraBackupLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraBackupLocation.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fraBackupLocation.Controls.Add(Me.cmdBackupLocation)
        Me.fraBackupLocation.Controls.Add(Me.txtBackupLocation)
        Me.fraBackupLocation.Controls.Add(Me.lblBackupLocation)
        Me.fraBackupLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraBackupLocation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraBackupLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraBackupLocation.Location = New System.Drawing.Point(3, 128)
        Me.fraBackupLocation.Name = "fraBackupLocation"
        Me.fraBackupLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraBackupLocation.Size = New System.Drawing.Size(595, 27)
        Me.fraBackupLocation.TabIndex = 5
        Me.fraBackupLocation.Text = "Frame1"
        '
        'cmdBackupLocation
        '
        Me.cmdBackupLocation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBackupLocation.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBackupLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBackupLocation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBackupLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBackupLocation.Location = New System.Drawing.Point(559, 1)
        Me.cmdBackupLocation.Name = "cmdBackupLocation"
        Me.cmdBackupLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBackupLocation.Size = New System.Drawing.Size(33, 23)
        Me.cmdBackupLocation.TabIndex = 8
        Me.cmdBackupLocation.Text = "..."
        Me.cmdBackupLocation.UseVisualStyleBackColor = True
        '
        'txtBackupLocation
        '
        Me.txtBackupLocation.AcceptsReturn = True
        Me.txtBackupLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBackupLocation.BackColor = System.Drawing.SystemColors.Window
        Me.txtBackupLocation.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBackupLocation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBackupLocation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBackupLocation.Location = New System.Drawing.Point(203, 1)
        Me.txtBackupLocation.MaxLength = 0
        Me.txtBackupLocation.Name = "txtBackupLocation"
        Me.txtBackupLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBackupLocation.Size = New System.Drawing.Size(350, 23)
        Me.txtBackupLocation.TabIndex = 7
        '
        'lblBackupLocation
        '
        Me.lblBackupLocation.AutoSize = True
        Me.lblBackupLocation.BackColor = System.Drawing.SystemColors.Control
        Me.lblBackupLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBackupLocation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBackupLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBackupLocation.Location = New System.Drawing.Point(1, 4)
        Me.lblBackupLocation.Name = "lblBackupLocation"
        Me.lblBackupLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBackupLocation.Size = New System.Drawing.Size(117, 16)
        Me.lblBackupLocation.TabIndex = 6
        Me.lblBackupLocation.Text = "lblBackupLocation :"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel2.Controls.Add(Me.picMain)
        Me.Panel2.Controls.Add(Me.cmbDBType)
        Me.Panel2.Controls.Add(Me.lblDSNName)
        Me.Panel2.Controls.Add(Me.lblDSN)
        Me.Panel2.Controls.Add(Me.lblDBType)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(595, 58)
        Me.Panel2.TabIndex = 20
        '
        'picMain
        '
        Me.picMain.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picMain.BackColor = System.Drawing.SystemColors.Control
        Me.picMain.Cursor = System.Windows.Forms.Cursors.Default
        Me.picMain.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picMain.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picMain.Image = CType(resources.GetObject("picMain.Image"), System.Drawing.Image)
        Me.picMain.Location = New System.Drawing.Point(559, 23)
        Me.picMain.Name = "picMain"
        Me.picMain.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picMain.Size = New System.Drawing.Size(32, 32)
        Me.picMain.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picMain.TabIndex = 5
        Me.picMain.TabStop = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.fraBackupLocation, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.fraDBName, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.fraDBPotoPath, 0, 2)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(8, 12)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(601, 158)
        Me.TableLayoutPanel1.TabIndex = 21
        '
        'frmDBConfig
        '
        Me.AcceptButton = Me.cmdCancel
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(621, 215)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.FlowLayoutPanelButtons)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDBConfig"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmDBConfig"
        Me.fraDBPotoPath.ResumeLayout(False)
        Me.fraDBPotoPath.PerformLayout()
        Me.fraDBName.ResumeLayout(False)
        Me.fraDBName.PerformLayout()
        Me.FlowLayoutPanelButtons.ResumeLayout(False)
        Me.fraBackupLocation.ResumeLayout(False)
        Me.fraBackupLocation.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.picMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
