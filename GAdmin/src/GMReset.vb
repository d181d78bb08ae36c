' Resets sale, invoicing, accounting, rental and client data for the administration module.
' ResetSale branches on whether the site is central. The central path resets shared sale data,
' deletes the company database files except GInvoicing.mdb, and empties the supervision files. It
' then clears accounting and invoicing, either by dropping their SQL Server databases or by
' cleaning the local invoicing file. Other sites reset only their own cash desk's shared data.
' Both paths call GADMI.DisconnectAll before deleting files, and both end by clearing exchange and
' pending print files.
Option Explicit On

Imports GBasic
Imports GBasic.GDeclaration
Imports GData
Imports GSale
Imports GInvoicing
Imports GAccount
Imports GStock
Imports GTransmission
Imports GGCLient
Imports GGRental
Imports System.IO
Imports GBasicCS

Public Class GMReset
    ''' <summary>
    ''' Every step runs even when an earlier one fails. Results are kept in four flags, and True is
    ''' returned only when the shared-data reset, accounting, invoicing and transmission cleanup all
    ''' succeeded. A skipped step leaves its flag True; for example, a non-central site never
    ''' touches accounting or invoicing.
    ''' </summary>
    Public Function ResetSale(ByVal companyCode As String, cashDeskCode As String) As Boolean
        Dim RetValue As Boolean = True
        Dim RetAccount As Boolean = True
        Dim RetInvoicing As Boolean = True
        Dim RetSupervision As Boolean = True
        Dim CurrentSeason As GSeason = New GSeason
        Dim ActiveSeason As GSeason = New GSeason
        Dim DirectoryPath As String
        Dim SuperviSionPath As String

        ' Both seasons are loaded first, because their codes are compared later to choose how the
        ' last ticket numbers are cleaned.
        CurrentSeason.FindCurrent()
        ActiveSeason.FindActive()
        DirectoryPath = Path.Combine(Path.Combine(GBasicGBGlobal_definst.GB.GPath, "DB"), companyCode)
        SuperviSionPath = Path.Combine(GBasicGBGlobal_definst.GB.GPath, "Supervision")
        ' si je suis centrale
        If GADMI.IsCentral Then
            ' si c'est la saison active, je cree une nouvelle base GSale à partir de GBasic et le delete si existante
            ' je vide GINVOICING
            ' je vide GACCOUNT
            Dim AccountBaseType As EDBDriverType = GAccountGAGlobal_definst.GA.BaseType
            ' The base types are captured before DisconnectAll and used after the files are
            ' removed. They decide between dropping a SQL Server database and cleaning the local
            ' invoicing file.
            Dim InvoicingBaseType As EDBDriverType = GInvoicingGIGlobal_definst.GI.BaseType
            ' Shared data is reset only when the current season is active and the sale layer is
            ' connected; otherwise this step counts as successful.
            If GBasicGBGlobal_definst.GB.IsSeasonCurrent AndAlso GSaleGSLGlobal_definst.GSL.IsConnected() Then
                RetValue = GSaleGSLGlobal_definst.GSL.ResetSharedDB(True)
                LogFile.LogStatus(TraceLevel.Info, "Reset shared data", RetValue)
            Else
                RetValue = True
            End If
            ' Connections are closed before the database files are deleted from disk just below.
            GADMI.DisconnectAll()
            ' GInvoicing.mdb is excluded from the deletion because ResetGInvoicing cleans it in
            ' place when invoicing is not on SQL Server.
            Dim ExcludeSet As Collection = New Collection
            ExcludeSet.Add("GInvoicing.mdb", "GInvoicing.mdb")
            ' The company directory's files go first, apart from the excluded one, and then its
            ' subdirectories.
            DeleteFilesInDirectory(DirectoryPath, "*.*", ExcludeSet)
            DeleteDirInDirectory(DirectoryPath)

            DeleteFilesInDirectory(SuperviSionPath, "*.*")

            ' Accounting is cleared only when it runs on SQL Server; otherwise RetAccount stays
            ' True.
            If AccountBaseType = EDBDriverType.SQLServerDriver Then
                RetAccount = ResetSQLServerGAccount(companyCode)
            End If
            RetInvoicing = ResetGInvoicing(companyCode, Path.Combine(DirectoryPath, "GInvoicing.mdb"), InvoicingBaseType)

            ' The flag is True when the active season and the current season have the same code,
            ' and False when their codes differ.
            GGlobal.CleanLastTicketNumber(ActiveSeason.Code.Value = CurrentSeason.Code.Value)
        Else
            ' si c'est la cde de la centrale, je cree une nouvelle base GSale à partir de GBasic et la delete si existante
            If GSaleGSLGlobal_definst.GSL.IsConnected Then
                ' Only this cash desk's part of the shared data is reset, and a disconnected sale
                ' layer counts as success.
                RetValue = GSaleGSLGlobal_definst.GSL.ResetSharedDBForCashDesk(companyCode, cashDeskCode, True)
            Else
                RetValue = True
            End If
            GADMI.DisconnectAll()
            ' Unlike the central path, nothing is excluded here, so GInvoicing.mdb is removed with
            ' the rest of the company directory.
            GBasicGBGlobal_definst.GB.DeleteFilesInDirectory(DirectoryPath, "*.*", Nothing)
            GBasicGBGlobal_definst.GB.DeleteDirInDirectory(DirectoryPath)
            GBasicGBGlobal_definst.GB.DeleteFilesInDirectory(SuperviSionPath, "*.*", Nothing)
            GGlobal.CleanLastTicketNumber(True)
        End If

        ' Exchange files are cleared only when an active season code is set, because the local
        ' database folder is named after that code. GTransmission.MDB is kept and cleaned by
        ' CleanTransmission instead, and that call's result becomes RetSupervision.
        If Not String.IsNullOrEmpty(GBasicGBGlobal_definst.GB.ActiveSeasonCode) Then
            ' dans tous les cas j'efface les fichiers d'échanges 
            Dim ExcludeTransmission As Collection = New Collection
            ExcludeTransmission.Add("GTransmission.MDB", "GTransmission.MDB")
            GBasicGBGlobal_definst.GB.DeleteFilesInDirectory(Path.Combine(Path.Combine(GBasicGBGlobal_definst.GB.GLocalPath, "LocalDB"), GBasicGBGlobal_definst.GB.ActiveSeasonCode),
                                      "*.*", ExcludeTransmission)
            ' The concatenated path points to the same folder as the Path.Combine call above, with
            ' the transmission file name appended.
            RetSupervision = GGlobal.CleanTransmission(GBasicGBGlobal_definst.GB.GLocalPath & "\LocalDB\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GTransmission.MDB")
        End If
        'supprime la trace des états a imprimer 
        GBasicGBGlobal_definst.GB.DeleteFilesInDirectory(GBasicGBGlobal_definst.GB.GLocalPath & "\PRINT\WAIT", "*.*", Nothing)
        GBasicGBGlobal_definst.GB.DeleteFilesInDirectory(GBasicGBGlobal_definst.GB.GLocalPath & "\PRINT\INPROCESS", "*.*", Nothing)

        ' The nested checks amount to a logical AND of all four step results.
        If RetValue Then
            If RetAccount Then
                If RetInvoicing Then
                    Return RetSupervision
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reinitializes a workstation. It resets this cash desk's shared data, then rebuilds DB and
    ''' INI under GPath from the model folders under G7Path when GPath is local. Finally it moves
    ''' the active season's local files into G7Path and deletes the season folders. It always
    ''' returns True, since no step's result is checked.
    ''' </summary>
    Public Function InitSale(ByVal companyCode As String, cashDeskCode As String) As Boolean

        GSaleGSLGlobal_definst.GSL.ResetSharedDBForCashDesk(companyCode, cashDeskCode, True)
        GADMI.DisconnectAll()
        ' Model copies are made only when GPath is not remote, so a remote base is left as it is.
        If Not GBasicGBGlobal_definst.GB.PathIsRemote(GBasicGBGlobal_definst.GB.GPath) Then
            ' on part d'une nouvelle base GBSASE
            GBasicGBGlobal_definst.GB.DeleteAllDirectory(GBasicGBGlobal_definst.GB.GPath & "\DB")
            GBasicGBGlobal_definst.GB.CopyAllDirectory(GBasicGBGlobal_definst.GB.G7Path & "\ModelDB", GBasicGBGlobal_definst.GB.GPath & "\DB", "*.*", True)
            GBasicGBGlobal_definst.GB.DeleteAllDirectory(GBasicGBGlobal_definst.GB.GPath & "\INI")
            GBasicGBGlobal_definst.GB.CopyAllDirectory(GBasicGBGlobal_definst.GB.G7Path & "\ModelINI", GBasicGBGlobal_definst.GB.GPath & "\INI", "*.*", True)
            GBasicGBGlobal_definst.GB.DeleteFilesInDirectory(GBasicGBGlobal_definst.GB.GPath & "\Supervision", "*.*", Nothing)
            ' Deleting GSeason.ini may fail, for example when the model INI set has no such file.
            ' The error is ignored, and normal error handling is restored right after.
            On Error Resume Next
            Kill(GBasicGBGlobal_definst.GB.GPath & "\INI\GSeason.ini")
            On Error GoTo 0
        End If
        ' The active season's transmission database and INI files are copied into G7Path before
        ' the season folders are deleted below. Reversing that order would delete the files before
        ' they were copied.
        If Not String.IsNullOrEmpty(GBasicGBGlobal_definst.GB.ActiveSeasonCode) Then
            ' réinitialise G7Path à partir de la saison active
            GBasicGBGlobal_definst.GB.CopyFile(GBasicGBGlobal_definst.GB.GLocalPath & "\LocalDB\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GTransmission.MDB", GBasicGBGlobal_definst.GB.G7Path & "\LocalDB\GTransmission.MDB", True)

            GBasicGBGlobal_definst.GB.CopyFilesInDirectory(GBasicGBGlobal_definst.GB.GLocalPath & "\LocalINI\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode, GBasicGBGlobal_definst.GB.G7Path & "\LocalINI\", "*.*")
            ' The GUISALE folder under LocalINI is removed between the two copies. The second copy
            ' overwrites the files the first one placed in G7Path.
            GBasicGBGlobal_definst.GB.DeleteAllDirectory(GBasicGBGlobal_definst.GB.GLocalPath & "\LocalINI\GUISALE\")
            ' les fichiers ini de saison sont dans G7PATH et ecrasé
            GBasicGBGlobal_definst.GB.CopyAllDirectory(GBasicGBGlobal_definst.GB.GLocalPath & "\LocalINI\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode, GBasicGBGlobal_definst.GB.G7Path & "\LocalINI\", "*.*", True)

            ' supprime les fichiers de la base locale
            GBasicGBGlobal_definst.GB.DeleteAllDirectory(GBasicGBGlobal_definst.GB.GLocalPath & "\LocalDB\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode)
            GBasicGBGlobal_definst.GB.DeleteAllDirectory(GBasicGBGlobal_definst.GB.GLocalPath & "\LocalINI\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode)
            GGlobal.CleanTransmission(GBasicGBGlobal_definst.GB.GLocalPath & "\LocalDB\GTransmission.MDB")
            GGlobal.CleanLastTicketNumber(True)
        End If
        ' supprime la trace des états a imprimer 
        GBasicGBGlobal_definst.GB.DeleteFilesInDirectory(GBasicGBGlobal_definst.GB.GLocalPath & "\PRINT\WAIT", "*.*", Nothing)
        GBasicGBGlobal_definst.GB.DeleteFilesInDirectory(GBasicGBGlobal_definst.GB.GLocalPath & "\PRINT\INPROCESS", "*.*", Nothing)
        ' Unlike ResetSale, InitSale also empties the WorkTrans folder under GPath.
        GBasicGBGlobal_definst.GB.DeleteFilesInDirectory(GBasicGBGlobal_definst.GB.GPath & "\WorkTrans", "*.*", Nothing)

        Return True
    End Function


    ''' <summary>
    ''' Each deletion runs only if the previous step succeeded, yet every step is logged. A failure
    ''' therefore shows as False for that table and for all later ones in the log.
    ''' </summary>
    Public Function ResetRentals() As Boolean
        Dim RetValue As Boolean

        RetValue = GGRentalGRentGlobal_definst.GRent.InitDB
        If RetValue Then RetValue = GGRentalGRentGlobal_definst.GRent.ExecuteQuery("DELETE FROM Rental")
        LogFile.LogStatus(TraceLevel.Info, "Delete Rental", RetValue)
        If RetValue Then RetValue = GGRentalGRentGlobal_definst.GRent.ExecuteQuery("DELETE FROM RentalHisto")
        LogFile.LogStatus(TraceLevel.Info, "Delete RentalHisto", RetValue)
        If RetValue Then RetValue = GGRentalGRentGlobal_definst.GRent.ExecuteQuery("DELETE FROM Guarantee")
        LogFile.LogStatus(TraceLevel.Info, "Delete Guarantee", RetValue)

        Return RetValue
    End Function

    Public Function ResetAllClients() As Boolean
        Dim RetValue As Boolean

        ' Init receives the product name read from the running assembly's version information.
        RetValue = GGCLientGGCGlobal_definst.GGC.Init(True, FileVersionInfo.GetVersionInfo(
                            Reflection.Assembly.GetExecutingAssembly.Location).ProductName)
        If RetValue Then
            RetValue = GGCLientGGCGlobal_definst.GGC.ResetClients(True)
        End If
        LogFile.LogStatus(TraceLevel.Info, "Reset data", RetValue)
        Return RetValue
    End Function

    ''' <summary>
    ''' Same as ResetAllClients except that ResetClients receives False; what that flag changes is
    ''' decided inside the client layer.
    ''' </summary>
    Public Function ResetSalesClients() As Boolean
        Dim RetValue As Boolean

        RetValue = GGCLientGGCGlobal_definst.GGC.Init(True, FileVersionInfo.GetVersionInfo(
                            Reflection.Assembly.GetExecutingAssembly.Location).ProductName)
        If RetValue Then
            RetValue = GGCLientGGCGlobal_definst.GGC.ResetClients(False)
        End If
        LogFile.LogStatus(TraceLevel.Info, "Reset data", RetValue)
        Return RetValue
    End Function

    ''' <summary>
    ''' Drops the company's accounting database on the SQL Server named by the accounting DSN. The
    ''' first two failed deletions are retried at once. From the third failure on, error number
    ''' -2147217802 shows an OK/Cancel box, and any other error stops the loop. Example: three
    ''' failures with that error, then OK, tries again; Cancel ends the loop and returns False.
    ''' </summary>
    Private Function ResetSQLServerGAccount(companyCode As String) As Boolean
        Dim pDsn As GDsn = New GDsn
        Dim SQLServer As GSQLServer = New GSQLServer
        Dim RetValue As Boolean = True
        Dim Counter As Short
        Dim [Continue] As Boolean ' continue a boucler alors qu'il y a un pb mais qui ne se résoud pas à qq secs

        LogFile.Log(TraceLevel.Info, "Reset accounting data")
        ' se connecte au serveur sql-server
        If RetValue Then RetValue = pDsn.Find(GAccountGAGlobal_definst.GA.DSN, EDBDriverType.SQLServerDriver)
        If RetValue Then
            RetValue = SQLServer.Connect(pDsn.SQLServer, GBasicGBGlobal_definst.GB.UserName, GBasicGBGlobal_definst.GB.Password)
            LogFile.LogStatus(TraceLevel.Info, String.Format("Connect to server {0}", pDsn.SQLServer), RetValue)
        End If
        ' If finding the DSN or connecting fails, the loop is skipped and that failure is
        ' returned.
        [Continue] = RetValue
        Counter = 0
        Do While [Continue]
            RetValue = SQLServer.DeleteDatabase(GAccountGAGlobal_definst.GA.SQLServerDBName(companyCode))
            LogFile.LogStatus(TraceLevel.Info, String.Format("Delete database {0}", GAccountGAGlobal_definst.GA.SQLServerDBName(companyCode)), RetValue)
            If RetValue Then
                [Continue] = False
            Else
                Counter = Counter + 1
                ' Counter keeps growing after the third failure, so each further failure with that
                ' error asks the user again.
                If Counter > 2 Then
                    If GADMI.Error.ErrNumber = -2147217802 Then
                        [Continue] = (MsgBox(GADMI.Error.message.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel) = MsgBoxResult.Ok)
                    Else
                        [Continue] = False
                    End If
                End If
            End If
        Loop
        Return RetValue
    End Function

    ''' <summary>
    ''' On SQL Server, uses the same retry scheme as ResetSQLServerGAccount, here for the invoicing
    ''' database. For any other base type, the local file at path is cleaned through CleanInvoicing.
    ''' </summary>
    Private Function ResetGInvoicing(CompanyCode As String, path As String, ByVal BaseType As EDBDriverType) As Boolean
        Dim Result As Collection = New Collection()
        Dim pDsn As GDsn = New GDsn
        Dim SQLServer As GSQLServer  = New GSQLServer()

        LogFile.Log(TraceLevel.Info, "Reset invoicing data")
        Dim RetValue As Boolean = True
        If BaseType = EDBDriverType.SQLServerDriver Then
            If RetValue Then RetValue = pDsn.Find(GInvoicingGIGlobal_definst.GI.DSN, EDBDriverType.SQLServerDriver)
            If RetValue Then
                RetValue = SQLServer.Connect(pDsn.SQLServer, GBasicGBGlobal_definst.GB.UserName, GBasicGBGlobal_definst.GB.Password)
                LogFile.LogStatus(TraceLevel.Info, String.Format("Connect to server {0}", pDsn.SQLServer), RetValue)
            End If
            Dim [Continue] As Boolean = RetValue
            Dim Counter As Short = 0
            Do While [Continue]
                RetValue = SQLServer.DeleteDatabase(GInvoicingGIGlobal_definst.GI.SQLServerDBName(CompanyCode))
                LogFile.LogStatus(TraceLevel.Info, String.Format("Delete database {0}", GInvoicingGIGlobal_definst.GI.SQLServerDBName(CompanyCode)), RetValue)
                If RetValue Then
                    [Continue] = False
                Else
                    Counter = Counter + 1
                    If Counter > 2 Then
                        If GADMI.Error.ErrNumber = -2147217802 Then
                            [Continue] = (MsgBox(GADMI.Error.message.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel) = MsgBoxResult.Ok)
                        Else
                            [Continue] = False
                        End If
                    End If
                End If
            Loop

        Else
            ' path is the GInvoicing.mdb that ResetSale kept out of the directory deletion.
            RetValue = GGlobal.CleanInvoicing(path)
        End If
        Return RetValue
    End Function
End Class
