''' <summary>
''' Compacts the Access databases. It disconnects all connections, then compacts each .mdb file Dir
''' finds directly under the DB folder, then the company's GAccount.mdb and GInvoicing.mdb, stopping
''' at the first failure. It reconnects in every case and returns whether all compactions succeeded.
''' </summary>
Public Class GMCompactDB

  Public Function Compact(ByRef Company As String) As Boolean

    Dim GRes As Boolean
    Dim GDummy As String

    GADMI.DisconnectAll()

    GRes = True

    GDummy = Dir(GBasicGBGlobal_definst.GB.GPath + "\DB\*.mdb", FileAttribute.Normal)

    While GDummy <> "" And GRes
      GRes = GBasicGBGlobal_definst.GB.CompactDatabase(GBasicGBGlobal_definst.GB.GPath + "\DB\" & GDummy, True)
      GDummy = Dir()
    End While

    If GRes Then GRes = GBasicGBGlobal_definst.GB.CompactDatabase(GBasicGBGlobal_definst.GB.GPath + "\DB\" + Company + "\GAccount.mdb", True)
    If GRes Then GRes = GBasicGBGlobal_definst.GB.CompactDatabase(GBasicGBGlobal_definst.GB.GPath + "\DB\" + Company + "\GInvoicing.mdb", True)

    GADMI.ConnectAll()

    Compact = GRes

  End Function

End Class
