Imports GBasic
Imports GSDControl

''' <summary>Hands out the one GGWGSDControl engine of the process.</summary>
Public Class GWGSDCGlobal
    Private Shared ReadOnly m_GWGSDC As New GGWGSDControl()

    Public ReadOnly Property GWGSDC() As GGWGSDControl
        Get
            Return m_GWGSDC
        End Get
    End Property
End Class

''' <summary>The engine under its bare name GWGSDC, for the code that imports the GWGSDControl namespace.</summary>
Public Module GWGSDCGlobals
    Public ReadOnly Property GWGSDC() As GGWGSDControl
        Get
            Return New GWGSDCGlobal().GWGSDC
        End Get
    End Property
End Module

''' <summary>
''' The windows of the access control: the view of a card's permissions, the passages of a card,
''' the blocked cards and the access-control reports. They work on the current access control
''' (GSDControl.GAccessControl.CurrentAccessControl).
''' </summary>
Public Class GGWGSDControl
    ''' <summary>
    ''' True while the access-control server is taken as reachable: set by Init when the
    ''' installation has an access control, then by the callers from each Connect.
    ''' </summary>
    Public bIsConnectedToSD370 As Boolean

    Public Function Init() As Boolean
        bIsConnectedToSD370 = GAccessControl.CurrentAccessControl IsNot Nothing
        Return True
    End Function

    ''' <summary>
    ''' Shows a card as read and its permissions, and lets the cashier choose what to do with the
    ''' checked permissions: cancel (AllowPermCancel), refund (AllowPermRefund), reload (those whose
    ''' ticket the price group sells), recycle them or the whole card (the cashier's right
    ''' SSEraseRecycle), or read the card again. SelectedPermissions gets the checked permissions;
    ''' closing the window answers RedirectToSales.
    ''' </summary>
    Public Function Display(ByVal ReadData As IReaderPermission.ReadPermissionData, ByVal CompanyCode As String, ByVal Cashier As GData.GCashier, ByVal PriceGroup As GData.GPriceGroup,
                            ByVal AllowPermCancel As Boolean, ByVal AllowPermRefund As Boolean, ByRef SelectedPermissions As GPermissionCollection) As GDeclaration.DisplayActionEnum
        Using window As New frmDisplay(ReadData, CompanyCode, Cashier, PriceGroup, AllowPermCancel, AllowPermRefund)
            window.ShowDialog()
            SelectedPermissions = window.SelectedPermissions
            Return window.Action
        End Using
    End Function

    ''' <summary>
    ''' Shows the passages recorded for a card (its chip id; its serial number and the client's
    ''' code head the window). False when there is no access control to ask.
    ''' </summary>
    Public Function ShowConsumation(ByVal ChipId As String, ByVal SerialNumber As String, ByVal CompanyCode As String, ByVal ClientCode As String) As Boolean
        Dim accessControl As GAccessControl = GAccessControl.CurrentAccessControl
        If accessControl Is Nothing Then Return False
        Dim title As String = "Passages " & SerialNumber & If(ClientCode = "", "", " - " & ClientCode)
        Using window As New frmList(title, accessControl.FindPassages(CompanyCode, ChipId))
            window.ShowDialog()
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Shows an access-control report of a company. EFollowKeycard asks for a card's chip id and
    ''' shows its passages.
    ''' </summary>
    Public Sub ShowReport(ByVal CompanyCode As GBString, ByVal Name As GDeclaration.EReportControlName)
        Dim accessControl As GAccessControl = GAccessControl.CurrentAccessControl
        If accessControl Is Nothing Then Return
        Select Case Name
            Case GDeclaration.EReportControlName.EFollowKeycard
                Dim chipId As String = InputBox("Chip id of the keycard", accessControl.Label).Trim()
                If chipId = "" Then Return
                Using window As New frmList("Passages " & chipId, accessControl.FindPassages(CompanyCode.Value, chipId))
                    window.ShowDialog()
                End Using
        End Select
    End Sub

    ''' <summary>Shows the cards that the gates refuse for a company, and blocks or unblocks cards.</summary>
    Public Sub ShowBlocked(ByVal CompanyCode As String)
        If GAccessControl.CurrentAccessControl Is Nothing Then Return
        Using window As New frmBlocked(CompanyCode)
            window.ShowDialog()
        End Using
    End Sub
End Class
