' Windows Forms sale screen that holds display colours, an empty grid table, working objects for
' the ticket, price group, contract customer and payment currency and type, and event-raising
' buttons and combo boxes. The constructor first decides whether this instance becomes the form's
' default instance, then builds the controls. The shared MePurple is set before any instance
' field, so MeLinkTicket can copy it. Dispose releases the components container only on explicit
' disposal and always passes the call to the base form.
Partial Friend Class frmSale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared, so every frmSale instance reads one value. Color is a structure, so later changes to
    ''' MePurple do not reach a MeLinkTicket that has already been initialised.
    ''' </summary>
    Public Shared MePurple As System.Drawing.Color = System.Drawing.Color.FromArgb(98, 98, 255)

    ''' <summary>
    ''' Created with no columns or rows, so anything reading it must add its schema first.
    ''' </summary>
    Private dtGridSale As New System.Data.DataTable
    Private MyfraOperation() As Integer = {0, -1, 1, 2, 0, -1, -1, -1, 0, -1, -1, 0, -1}
    Private MeRed As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 66, 66)
    Private MeBlue As System.Drawing.Color = System.Drawing.Color.FromArgb(0, 128, 255)
    Private MeGridSelect As System.Drawing.Color = System.Drawing.Color.FromArgb(0, 0, 255)
    Private MeTransaction As System.Drawing.Color = System.Drawing.Color.FromArgb(7, 135, 167)
    Private MePayment As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 128, 239)
    Private MeSale As System.Drawing.Color = System.Drawing.Color.FromArgb(183, 183, 255)
    Private MeCancel As System.Drawing.Color = System.Drawing.Color.FromArgb(240, 242, 177)
    Private MeCancelLinkTicket As System.Drawing.Color = System.Drawing.Color.FromArgb(245, 238, 129)
    Private MeVoucher As System.Drawing.Color = System.Drawing.Color.FromArgb(183, 255, 183)
    Private MeVoucherLinkTicket As System.Drawing.Color = System.Drawing.Color.FromArgb(100, 200, 100)
    Private MeVoucherCancel As System.Drawing.Color = System.Drawing.Color.FromArgb(167, 140, 179)
    Private MeVoucherCancelLinkTicket As System.Drawing.Color = System.Drawing.Color.FromArgb(132, 98, 147)
    ''' <summary>
    ''' Takes the current MePurple when the instance is created, giving link-ticket rows the same
    ''' colour as the shared purple (98, 98, 255).
    ''' </summary>
    Private MeLinkTicket As System.Drawing.Color = MePurple
    Private myForm As New GUI.GForm
    Private Calculate As New GUI.GCalculate
    Private SError As New GSale.GSError
    Private bComboTicketHandleChange As Boolean = True
    Private PaymentNeverUse As Boolean
    Private z As String
    Friend MoreInfo As New GData.GMoreInfo
    Friend Obligatory As New GBasic.GBBoolean
    Private P As New GBasic.GBDouble
    Private PLT As New GBasic.GBDouble
    Friend MyTicket As New GData.GTicket
    Friend MyPriceGroup As New GData.GPriceGroup
    Private MyContractCustomer As New GData.GContractCustomer
    Private MyPaymentCurrency As New GData.GCurrency
    Private MyPaymentType As New GData.GPaymentType

    ''' <summary>
    ''' Registers the default instance before InitializeComponent runs, so during control
    ''' construction the default instance can already refer to a form whose controls do not exist
    ''' yet.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Only the first qualifying instance is registered, and later instances leave the existing
        ' default untouched.
        If m_vb6FormDefInstance Is Nothing Then
            ' While the default instance is being created on purpose, this object is taken as the
            ' default without checking the entry point.
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' Assembly.EntryPoint returns Nothing when the executing assembly has no entry
                ' point. The DeclaringType access then throws, and the empty Catch leaves the
                ' default instance unset.
                Try
                    ' The start-up form becomes the default instance
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        ' Reached only when the program's Main method is declared on frmSale
                        ' itself.
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Disposing is True when called through Dispose and False from the finalizer. Managed
    ''' components are released only in the first case, because during finalization they may already
    ''' have been collected.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            ' Guards against a form whose components container was never created.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Always called so the base form frees its window handle and controls, whatever the value
        ' of Disposing.
        MyBase.Dispose(Disposing)
    End Sub

    ''' <summary>
    ''' WithEvents fields let Handles-clause handlers follow whatever control is assigned, detaching
    ''' from the old control and attaching to the new one on each assignment.
    ''' </summary>
    Public WithEvents cmdOrder As System.Windows.Forms.Button
    Public WithEvents cmdFidelity As System.Windows.Forms.Button
    Public WithEvents cmdTempoSki As System.Windows.Forms.Button
    Public WithEvents cboRePaymentTypeCode As System.Windows.Forms.ComboBox
    Public WithEvents cboRePaymentType As System.Windows.Forms.ComboBox
    Public WithEvents lblRepaymentType As System.Windows.Forms.Label
    Public WithEvents lblAmountRType As System.Windows.Forms.Label
    ''' <summary>
    ''' This group box and the buttons below follow the same WithEvents rule, so replacing a field
    ''' at run time moves its event handlers to the new control.
    ''' </summary>
    Public WithEvents _fraOperation_2 As System.Windows.Forms.GroupBox
    Public WithEvents _cmdShiftF_112 As System.Windows.Forms.Button
    Public WithEvents _cmdCtrlF_112 As System.Windows.Forms.Button
    Public WithEvents _cmdAltF_112 As System.Windows.Forms.Button
    Public WithEvents _cmdF_114 As System.Windows.Forms.Button
    Public WithEvents _cmdF_115 As System.Windows.Forms.Button
    Public WithEvents _cmdF_116 As System.Windows.Forms.Button
    Public WithEvents _cmdF_117 As System.Windows.Forms.Button
    Public WithEvents _cmdF_118 As System.Windows.Forms.Button
    Public WithEvents _cmdF_119 As System.Windows.Forms.Button
    Public WithEvents _cmdF_120 As System.Windows.Forms.Button
    Public WithEvents _cmdF_121 As System.Windows.Forms.Button
    Public WithEvents _cmdF_122 As System.Windows.Forms.Button
    Public WithEvents _cmdF_123 As System.Windows.Forms.Button
    Public WithEvents _cmdShiftF_113 As System.Windows.Forms.Button
    Public WithEvents _cmdShiftF_114 As System.Windows.Forms.Button
    Public WithEvents _cmdShiftF_115 As System.Windows.Forms.Button
    Public WithEvents _cmdShiftF_116 As System.Windows.Forms.Button
    Public WithEvents _cmdShiftF_117 As System.Windows.Forms.Button
    Public WithEvents _cmdShiftF_118 As System.Windows.Forms.Button
    Public WithEvents _cmdShiftF_119 As System.Windows.Forms.Button
    Public WithEvents _cmdShiftF_120 As System.Windows.Forms.Button
    Public WithEvents _cmdShiftF_121 As System.Windows.Forms.Button
    Public WithEvents _cmdShiftF_122 As System.Windows.Forms.Button
    Public WithEvents _cmdShiftF_123 As System.Windows.Forms.Button
    Public WithEvents _cmdAltF_114 As System.Windows.Forms.Button
    Public WithEvents _cmdAltF_115 As System.Windows.Forms.Button
    Public WithEvents _cmdAltF_116 As System.Windows.Forms.Button
    Public WithEvents _cmdAltF_117 As System.Windows.Forms.Button
    Public WithEvents _cmdAltF_118 As System.Windows.Forms.Button
    Public WithEvents _cmdAltF_119 As System.Windows.Forms.Button
    Public WithEvents _cmdAltF_120 As System.Windows.Forms.Button
    Public WithEvents _cmdAltF_121 As System.Windows.Forms.Button
    Public WithEvents _cmdAltF_122 As System.Windows.Forms.Button
    Public WithEvents _cmdAltF_123 As System.Windows.Forms.Button
    Public WithEvents _cmdF_113 As System.Windows.Forms.Button
    Public WithEvents _cmdF_112 As System.Windows.Forms.Button
    Public WithEvents _cmdCtrlF_113 As System.Windows.Forms.Button
    Public WithEvents _cmdAltF_113 As System.Windows.Forms.Button
    Public WithEvents _cmdCtrlF_115 As System.Windows.Forms.Button
    Public WithEvents _cmdCtrlF_116 As System.Windows.Forms.Button
    Public WithEvents _cmdCtrlF_117 As System.Windows.Forms.Button
    Public WithEvents _cmdCtrlF_118 As System.Windows.Forms.Button
    Public WithEvents _cmdCtrlF_119 As System.Windows.Forms.Button
    Public WithEvents _cmdCtrlF_120 As System.Windows.Forms.Button
    Public WithEvents _cmdCtrlF_121 As System.Windows.Forms.Button
    Public WithEvents _cmdCtrlF_122 As System.Windows.Forms.Button
    Public WithEvents _cmdCtrlF_123 As System.Windows.Forms.Button

End Class
