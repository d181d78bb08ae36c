Partial Class frmGTSKPrinting
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Public WithEvents tmrGTSKPrinting As System.Windows.Forms.Timer
    Private WithEvents mnuContextMain As System.Windows.Forms.ContextMenu
    Private mnuSave As System.Windows.Forms.MenuItem
    Private mnuPause As System.Windows.Forms.MenuItem
    Private mnuQuit As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tmrGTSKPrinting = New System.Windows.Forms.Timer(components)
        '
        'tmrGTSKPrinting
        '
        Me.tmrGTSKPrinting.Interval = 10
        '
        'frmGTSKPrinting
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(160, 26)
        Me.ControlBox = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(11, 49)
        Me.Name = "frmGTSKPrinting"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "GTSKPrinting"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
    End Sub
End Class
