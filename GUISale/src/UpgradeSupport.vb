''' <summary>
''' Keeps one shared instance of each referenced library's global object and exposes the main
''' engines through short read-only properties. InitUpgradeSupport fills every field; until it runs
''' each field is Nothing, so it must be called before any field or property here is read. The
''' properties cache nothing themselves: each read goes through the instance stored in the field at
''' that moment, so a later InitUpgradeSupport call changes what they return.
''' </summary>
Module UpgradeSupport
    ''' <summary>
    ''' Friend fields are visible only inside this assembly; within this module InitUpgradeSupport
    ''' is the only code that assigns them.
    ''' </summary>
    Friend DAODBEngine_definst As DAO.DBEngine
    Friend GDeviceGDevGlobal_definst As GDevice.GDevGlobal
    Friend GPictureGPGlobal_definst As GPicture.GPGlobal
    Friend GReportClientGRCGlobal_definst As GReportClient.GRCGlobal
    Friend GSDControlGSDGlobal_definst As GSDControl.GSDGlobal
    Friend GBasicGBGlobal_definst As GBasic.GBGlobal
    Friend GReportGRGlobal_definst As GReport.GRGlobal
    Friend GDataGDGlobal_definst As GData.GDGlobal
    Friend GSaleGSLGlobal_definst As GSale.GSLGlobal
    Friend GStockGlobal_definst As GStock.GGStock
    Friend GGRentalGRentGlobal_definst As GGRental.GRentGlobal
    Friend GUIGUIGlobal_definst As GUI.GUIGlobal
    Friend GCardGCGlobal_definst As GCard.GCGlobal
    Friend GGCardSystemGCSGlobal_definst As GGCardSystem.GCSGlobal
    Friend GGCLientGGCGlobal_definst As GGCLient.GGCGlobal
    Friend GWGCardGWGCDGlobal_definst As GWGCard.GWGCDGlobal
    Friend GWGCardSystemGWGCSGlobal_definst As GWGCardSystem.GWGCSGlobal
    Friend GWGSDControlGWGSDCGlobal_definst As GWGSDControl.GWGSDCGlobal
    Friend GWGClientGWGCGlobal_definst As GWGClient.GWGCGlobal
    Friend GGPLApplication_definst As GPLApplication.GGPLApplication

    ''' <summary>
    ''' Creates a new instance for every field in turn, replacing any earlier one, so a second call
    ''' drops the references this module held to the first set.
    ''' </summary>
    Public Sub InitUpgradeSupport()
        DAODBEngine_definst = New DAO.DBEngine
        GDeviceGDevGlobal_definst = New GDevice.GDevGlobal
        GPictureGPGlobal_definst = New GPicture.GPGlobal
        GReportClientGRCGlobal_definst = New GReportClient.GRCGlobal
        GSDControlGSDGlobal_definst = New GSDControl.GSDGlobal
        GBasicGBGlobal_definst = New GBasic.GBGlobal
        GReportGRGlobal_definst = New GReport.GRGlobal
        GDataGDGlobal_definst = New GData.GDGlobal
        GSaleGSLGlobal_definst = New GSale.GSLGlobal
        GStockGlobal_definst = New GStock.GGStock
        GGRentalGRentGlobal_definst = New GGRental.GRentGlobal
        GUIGUIGlobal_definst = New GUI.GUIGlobal
        GCardGCGlobal_definst = New GCard.GCGlobal
        GGCardSystemGCSGlobal_definst = New GGCardSystem.GCSGlobal
        GGCLientGGCGlobal_definst = New GGCLient.GGCGlobal
        GWGCardGWGCDGlobal_definst = New GWGCard.GWGCDGlobal
        GWGCardSystemGWGCSGlobal_definst = New GWGCardSystem.GWGCSGlobal
        GWGSDControlGWGSDCGlobal_definst = New GWGSDControl.GWGSDCGlobal
        GWGClientGWGCGlobal_definst = New GWGClient.GWGCGlobal
        GGPLApplication_definst = New GPLApplication.GGPLApplication
    End Sub

    ''' <summary>The engines under the short names that several files use.</summary>
    Friend ReadOnly Property GB As GBasic.GGBasic
        Get
            ' Throws NullReferenceException if InitUpgradeSupport has not run, because the backing
            ' field is still Nothing.
            Return GBasicGBGlobal_definst.GB
        End Get
    End Property

    Friend ReadOnly Property GD As GData.GGData
        Get
            Return GDataGDGlobal_definst.GD
        End Get
    End Property

    Friend ReadOnly Property GSL As GSale.GGSale
        Get
            Return GSaleGSLGlobal_definst.GSL
        End Get
    End Property

    Friend ReadOnly Property GGC As GGCLient.GGGCLient
        Get
            Return GGCLientGGCGlobal_definst.GGC
        End Get
    End Property

    Friend ReadOnly Property GWGC As GWGClient.GGWGClient
        Get
            ' Same pattern as GB: every read goes through the stored global instance, so it fails
            ' the same way before initialisation.
            Return GWGClientGWGCGlobal_definst.GWGC
        End Get
    End Property
End Module
