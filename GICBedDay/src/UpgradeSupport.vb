' Creates one default instance of each library's global object, which the other files use for
' setup and lookups.
Option Strict Off
Option Explicit On

Module UpgradeSupport
    Friend GAccountGAGlobal_definst As New GAccount.GAGlobal
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
    Friend GDataGDGlobal_definst As New GData.GDGlobal
    Friend GInvoicingGIGlobal_definst As New GInvoicing.GIGlobal
    Friend GSafeGSGlobal_definst As New GSafe.GSGlobal
End Module
