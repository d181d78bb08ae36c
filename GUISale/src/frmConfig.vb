Option Strict Off
Option Explicit On
Imports GUI
Imports GData

Partial Friend Class frmConfig
	Inherits System.Windows.Forms.Form

	Const NBTAPE As Short = 11
	Const NBSPACE As Short = 25
	Const NBTICKET As Short = 5
	Const NBLABEL As Short = 52
	Const NBOTHER As Short = 40
	
	''' <summary>
	''' Shared, so one value serves every open frmConfig; setting it through one instance changes it
	''' for all.
	''' </summary>
	Public Shared ConnectName As String
	
	Private MyResult As DAO.Recordset
	''' <summary>
	''' Field initializers run right after MyBase.New and before InitializeComponent, so the message
	''' box exists before any control is created.
	''' </summary>
	Dim Msg7Box As New GUI.GMessageBox
	Dim bComponentsLoaded As Boolean
	
#Region "Windows Form Designer generated code "
	Public Sub New()
		' The base form must be constructed before InitializeComponent adds controls to it.
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' When Disposing is False the call comes from the finalizer, where other managed objects
        ' may already be finalized, so the component container is released only on an explicit
        ' Dispose.
        If Disposing Then
            ' Guards against components being Nothing, which it is until something assigns it.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Always reached, so the base form frees its window handle and child controls whichever
        ' way Dispose was called.
        MyBase.Dispose(Disposing)
    End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' A field declared WithEvents keeps its Handles bindings when reassigned, so the handlers move
	''' to the new control.
	''' </summary>
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents chkDuplicataAfterTickets As System.Windows.Forms.CheckBox
	Public WithEvents chkAuFilDeLEau As System.Windows.Forms.CheckBox
	Public WithEvents chkInvoicingWithKCNum As System.Windows.Forms.CheckBox
#End Region 
End Class
