''' <summary>
''' Provides module-wide default instances of each referenced library's global object, created when
''' the module is first used and shared by the whole assembly through its Friend fields. GSeason,
''' for example, reads settings through GBasicGBGlobal_definst. MyGGUISale builds its GUISaleGlobal
''' on first read and keeps it, then returns that object's GGUISale member each time.
''' </summary>
Module UpgradeSupport
    Private _myGGUISale As GGGUISale.GUISaleGlobal
    Public ReadOnly Property MyGGUISale() As GGGUISale.GGGGUISale
        Get
            If _myGGUISale Is Nothing Then
                _myGGUISale = New GGGUISale.GUISaleGlobal
            End If
            Return _myGGUISale.GGUISale
        End Get
    End Property

    Friend GAdminGlobal_definst As New GAdminGlobal()
    Friend GDataGDGlobal_definst As New GData.GDGlobal()
    Friend GSafeGSGlobal_definst As New GSafe.GSGlobal()
    Friend GSaleGSLGlobal_definst As New GSale.GSLGlobal()
    Friend GDeviceGDevGlobal_definst As New GDevice.GDevGlobal()
    Friend GGCLientGGCGlobal_definst As New GGCLient.GGCGlobal()
    Friend GTransmissionGTGlobal_definst As New GTransmission.GTGlobal()
    Friend GUIGeskiGUIGlobal_definst As New GUIGeski.GUIGlobal()
    Friend GWGClientGWGCGlobal_definst As New GWGClient.GWGCGlobal()
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal()
    Friend GUIGUIGlobal_definst As New GUI.GUIGlobal()
    Friend GAccountGAGlobal_definst As New GAccount.GAGlobal()
    Friend GInvoicingGIGlobal_definst As New GInvoicing.GIGlobal()
    Friend GGRentalGRentGlobal_definst As New GGRental.GRentGlobal()

End Module
