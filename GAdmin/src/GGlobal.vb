' Holds the module-wide state shared across GAdmin: the init flag, config, message file, database
' connection, season helpers and the GADMI instance, all filled by the GGAdmin constructor. It
' also provides maintenance helpers that reset databases. CleanInvoicing rebuilds an invoicing
' database from a model copy and keeps only its configuration tables, CleanTransmission empties
' the transmission state tables, and CleanLastTicketNumber clears stored ticket numbers. The file
' and directory helpers wrap GB calls and log each outcome through LogFile, which raises failures
' to error level.
Imports GAdmin.GDeclaration
Imports GBasic.GBasic
Imports GBasic.GDeclaration
Imports System.IO

Module GGlobal
  'Public cadenas et datas
  Public InitOK As Boolean 'si L'init de GADMI sans erreur

  Public MADMConfig As GMADMConfig
  Public MMessage As GBasic.GMMessage

  Public config As GBasic.GConfig
  ''' <summary>
  ''' Used by the GGAdmin wrappers and GMADMConfig. ConnectDB replaces it and DisconnectDB sets it
  ''' to Nothing, so it stays Nothing until the next ConnectDB.
  ''' </summary>
  Public MDB As GBasic.GMDB
  Public MSeason As GMSeason
  Public MFileSeason As GMFileSeason
  'Objet Global
  Public GADMI As GGAdmin
  Public MLockDatabase As GMLockDatabase
  Public MCCashState As GMCCashState

  ''' <summary>
  ''' Copies the model GInvoicing.mdb into GB.Temp, imports six configuration tables from the
  ''' database at path with the Access IN clause, and finally copies the result back over path. Each
  ''' step runs only after the previous one succeeded, so any failure leaves path untouched.
  ''' </summary>
  Public Function CleanInvoicing(ByRef path As String) As Boolean
    Dim DBDAO As GBasic.GMDBDAO = New GBasic.GMDBDAO
    Dim query As String = ""
    Dim DBPath As String = ""
    ' Doubles single quotes so the path stays inside the quoted IN clause;
    ' D:\Data's\GInvoicing.mdb becomes D:\Data''s\GInvoicing.mdb.
    Dim sqlPath As String = Replace(path, "'", "''")

    LogFile.Log(GBasicCS.TraceLevel.TLInfo, "Clean invoicing data")

    CleanInvoicing = GBasicGBGlobal_definst.GB.MakeDirectory(GBasicGBGlobal_definst.GB.Temp)
    If CleanInvoicing Then
      DBPath = GBasicGBGlobal_definst.GB.Temp & "\GInvoicing.mdb"
      CleanInvoicing = CopyFile(GBasicGBGlobal_definst.GB.G7Path & "\ModelDB\GInvoicing.mdb", DBPath)
    End If

    If CleanInvoicing Then CleanInvoicing = DBDAO.Init(DBPath, False)
    If CleanInvoicing Then
      query = "INSERT INTO Config SELECT * FROM Config in '" & sqlPath & "'"
      CleanInvoicing = DBDAO.ExecuteQuery(query)
      LogFile.LogStatus(GBasicCS.TraceLevel.TLVerbose, "Restore Config", CleanInvoicing)
    End If
    If CleanInvoicing Then
      query = "INSERT INTO AdjAccount SELECT * FROM AdjAccount in '" & sqlPath & "'"
      CleanInvoicing = DBDAO.ExecuteQuery(query)
      LogFile.LogStatus(GBasicCS.TraceLevel.TLVerbose, "Restore AdjAccount", CleanInvoicing)
    End If
    If CleanInvoicing Then
      query = "INSERT INTO GroupConfig SELECT * FROM GroupConfig in '" & sqlPath & "'"
      CleanInvoicing = DBDAO.ExecuteQuery(query)
      LogFile.LogStatus(GBasicCS.TraceLevel.TLVerbose, "Restore GroupConfig", CleanInvoicing)
    End If
    If CleanInvoicing Then
      query = "INSERT INTO PaymentDateCalculation SELECT * FROM PaymentDateCalculation in '" & sqlPath & "'"
      CleanInvoicing = DBDAO.ExecuteQuery(query)
      LogFile.LogStatus(GBasicCS.TraceLevel.TLVerbose, "Restore PaymentDateCalculation", CleanInvoicing)
    End If
    If CleanInvoicing Then
      query = "INSERT INTO StartPaymentDateCalculation SELECT * FROM StartPaymentDateCalculation in '" & sqlPath & "'"
      CleanInvoicing = DBDAO.ExecuteQuery(query)
      LogFile.LogStatus(GBasicCS.TraceLevel.TLVerbose, "Restore StartPaymentDateCalculation", CleanInvoicing)
    End If
    If CleanInvoicing Then
      query = "INSERT INTO LetterConfig SELECT * FROM LetterConfig in '" & sqlPath & "'"
      CleanInvoicing = DBDAO.ExecuteQuery(query)
      LogFile.LogStatus(GBasicCS.TraceLevel.TLVerbose, "Restore LetterConfig", CleanInvoicing)
    End If
    ' The temporary database is closed before it is copied back over the original.
    DBDAO.Dispose()
    If CleanInvoicing Then
      CleanInvoicing = CopyFile(DBPath, path)
    End If
  End Function

  Public Function CleanTransmission(ByVal path As String) As Boolean
    Dim DBDAO As GBasic.GMDBDAO = New GBasic.GMDBDAO
    Dim query As String

    ' Works on the file at path directly, and DBDAO is disposed even when Init failed.
    CleanTransmission = DBDAO.Init(path, False)
    If CleanTransmission Then
      query = "DELETE FROM AccountState"
      CleanTransmission = DBDAO.ExecuteQuery(query)
      query = "DELETE FROM SCTransmissionState"
      CleanTransmission = DBDAO.ExecuteQuery(query) And CleanTransmission
      query = "DELETE FROM TransmissionState"
      ' Every delete runs; the result is True only when all three succeed.
      CleanTransmission = DBDAO.ExecuteQuery(query) And CleanTransmission
    End If
    DBDAO.Dispose()
    Return CleanTransmission
  End Function

  ''' <summary>
  ''' The registry is reset only when requested, and a failure there returns before the GDevice
  ''' database is touched.
  ''' </summary>
  Public Function CleanLastTicketNumber(ByVal ResetLastTicketProduced As Boolean) As Boolean
    If ResetLastTicketProduced AndAlso Not CleanLastTicketNumberInRegistry() Then
      Return False
    End If
    Return CleanLastTicketNumberInGDeviceMDB(GBasicGBGlobal_definst.GB.GPath)
  End Function

  Public Function CleanLastTicketNumberInRegistry() As Boolean
    ' Stores 0 through LastTicketProducedStore and logs the outcome.
    CleanLastTicketNumberInRegistry = GBasicGBGlobal_definst.GB.LastTicketProducedStore(0)
    LogFile.LogStatus(GBasicCS.TraceLevel.TLInfo, "Clean last ticket number in registry", CleanLastTicketNumberInRegistry)
  End Function

  Public Function CleanLastTicketNumberInGDeviceMDB(ByVal path As String) As Boolean
    Dim DBDAO As GBasic.GMDBDAO = New GBasic.GMDBDAO
    ' For a GPath of C:\App, this gives C:\App\DB\GDevice.MDB.
    Dim DBPath As String = System.IO.Path.Combine(path, "DB\GDevice.MDB")

    CleanLastTicketNumberInGDeviceMDB = DBDAO.Init(DBPath, False)
    If CleanLastTicketNumberInGDeviceMDB Then
      CleanLastTicketNumberInGDeviceMDB = DBDAO.ExecuteQuery("DELETE FROM LastTicketNumber")
    End If
    LogFile.LogStatus(GBasicCS.TraceLevel.TLInfo, "Delete last ticket number", CleanLastTicketNumberInGDeviceMDB)
    Return CleanLastTicketNumberInGDeviceMDB
  End Function

  ''' <summary>
  ''' A DriverType of ACCESS returns False right away. Any other driver reads Server into SQLServer,
  ''' with (local) as the default, and the function returns whether that read succeeded.
  ''' </summary>
  Public Function IsInvoicingSQL(ByRef path As String, ByRef SQLServer As String) As Boolean
    Dim iniConfig As GBasic.GConfig = New GBasic.GConfig
    Dim ok As Boolean
    Dim driverType As String = ""

    iniConfig.Init(path & "\ini\ginvoicing.ini")
    ok = iniConfig.ReadString("Database", "DriverType", "ACCESS", driverType, False)
    If ok Then
      If driverType = "ACCESS" Then
        IsInvoicingSQL = False
        Exit Function
      End If
      ok = iniConfig.ReadString("Database", "Server", "(local)", SQLServer, False)
    End If

    IsInvoicingSQL = ok
  End Function
  ''' <summary>
  ''' A missing directory counts as success, while an exception becomes False; both outcomes are
  ''' logged.
  ''' </summary>
  Public Function DeleteAllDirectory(ByVal path As String) As Boolean
    Dim ok As Boolean = True

    Try
      If System.IO.Directory.Exists(path) Then ok = GBasicGBGlobal_definst.GB.DeleteAllDirectory(path)
    Catch e As Exception
      ok = False
    End Try
    LogFile.LogStatus(GBasicCS.TraceLevel.TLVerbose, String.Format("Delete directory [{0}]", path), ok)
    Return ok
  End Function
 

  ''' <summary>
  ''' Appends directory to both roots; for example, C:\A, D:\B and INI copy C:\A\INI to D:\B\INI.
  ''' </summary>
  Public Function CopyAllDirectory(ByVal root As String, ByVal dest As String, ByVal directory As String) As Boolean
    Return CopyAllDirectory(System.IO.Path.Combine(root, directory), System.IO.Path.Combine(dest, directory))
  End Function

  ''' <summary>
  ''' A missing source returns True without copying or logging, and an exception returns False
  ''' without logging.
  ''' </summary>
  Public Function CopyAllDirectory(ByVal rootPath As String, ByVal destPath As String) As Boolean
    Dim ok As Boolean
    Dim comp As String = "*.*" 'mandatory for copy all file
    Try
      If System.IO.Directory.Exists(rootPath) Then
        ok = GBasicGBGlobal_definst.GB.CopyAllDirectory(rootPath, destPath, comp, True)
        LogFile.LogStatus(GBasicCS.TraceLevel.TLVerbose, String.Format("Copy directory from [{0}] to [{1}]", rootPath, destPath), ok)
        Return ok
      End If
    Catch e As Exception
      Return False
    End Try
    Return True
  End Function

  ''' <summary>
  ''' Logs the intended copy before it runs; no result is returned.
  ''' </summary>
  Public Sub CopyFilesInDirectory(ByVal rootPath As String, ByVal destPath As String, ByVal pattern As String)
    LogFile.Log(GBasicCS.TraceLevel.TLVerbose, String.Format("Copy {0} files from [{1}] to [{2}]", pattern, rootPath, destPath))
    GBasicGBGlobal_definst.GB.CopyFilesInDirectory(rootPath, destPath, pattern)
  End Sub

  Public Sub DeleteFilesInDirectory(ByVal path As String, ByVal pattern As String, ByVal exceptFiles As Collection)
    LogFile.Log(GBasicCS.TraceLevel.TLVerbose, String.Format("Delete {0} files in [{1}]", pattern, path))
    GBasicGBGlobal_definst.GB.DeleteFilesInDirectory(path, pattern, exceptFiles)
  End Sub

  ''' <summary>
  ''' Passes Nothing, so no file is exempt from deletion.
  ''' </summary>
  Public Sub DeleteFilesInDirectory(ByVal path As String, ByVal pattern As String)
    LogFile.Log(GBasicCS.TraceLevel.TLVerbose, String.Format("Delete {0} files in [{1}]", pattern, path))
    GBasicGBGlobal_definst.GB.DeleteFilesInDirectory(path, pattern, Nothing)
  End Sub

  Public Function CopyFile(ByVal sourceFile As String, ByVal destFile As String) As Boolean
    ' Copies with the overwrite flag set to True, replacing any existing destination file.
    Dim ok As Boolean = GBasicGBGlobal_definst.GB.CopyFile(sourceFile, destFile, True)
    LogFile.LogStatus(GBasicCS.TraceLevel.TLVerbose, String.Format("Copy file from [{0}] to [{1}]", sourceFile, destFile), ok)
    Return ok
  End Function

  ''' <summary>
  ''' A file that does not exist counts as a successful delete.
  ''' </summary>
  Public Function DeleteFile(ByVal path As String) As Boolean
    Dim ok As Boolean = True

    Try
      If System.IO.File.Exists(path) Then System.IO.File.Delete(path)
    Catch e As Exception
      ok = False
    End Try
    LogFile.LogStatus(GBasicCS.TraceLevel.TLVerbose, String.Format("Delete file [{0}]", path), ok)
    Return ok
  End Function

  Public Sub DeleteDirInDirectory(ByVal path As String)
    LogFile.Log(GBasicCS.TraceLevel.TLVerbose, String.Format("Delete all directories in [{0}]", path))
    GBasicGBGlobal_definst.GB.DeleteDirInDirectory(path)
  End Sub

End Module
