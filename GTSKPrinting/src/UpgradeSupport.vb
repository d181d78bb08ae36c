''' <summary>
''' Holds one shared default instance of each global object that the rest of the application reaches
''' through these fields.
''' </summary>
Friend Module UpgradeSupport
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
    Friend GDeviceGDevGlobal_definst As New GDevice.GDevGlobal
    Friend GGPLApplication_definst As New GPLApplication.GGPLApplication
End Module
