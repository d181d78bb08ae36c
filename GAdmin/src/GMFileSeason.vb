' Creates, deletes, activates and relocates season data folders, and keeps DSN entries, global
' paths and SQL database names in step with where a season's data lives. SetCurrent and
' CloseCurrent first call MoveSeason, then, for an active season, repoint paths and DSNs through
' ChangeGPath, ChangeDSN and ChangeDSN_SharedDB, and finally rename SQL databases through
' RenameSQLAccountInvoicing. MoveSeason saves the databases listed in the ProtectedDB section to a
' temp folder before it clears and copies, and puts them back afterwards. State is shared through
' the global GB, GD and GSL objects, GGlobal.config and GGlobal.GADMI.Error, and the INI files in
' each season folder. Most methods carry a flagOK Boolean from step to step and skip the remaining
' steps once one fails.
Option Strict Off
Option Explicit On

Imports System.IO
Imports GBasic
Imports GBasicCS

''' <summary>
''' The class has no fields. Every method works through global objects and the file system, so any
''' instance behaves the same as any other.
''' </summary>
Public Class GMFileSeason

    ''' <summary>
    ''' These are message indices. Each one is passed with group 1 to GGlobal.MMessage.FindMessage.
    ''' Every message has a matching Title entry that is used as the message box caption.
    ''' </summary>
    Private Enum ELabel
        EmsgSeasonNotDelete = 2
        EmsgSeasonNotDeleteTitle = 3
        EmsgSaveTmpAdmin = 4
        EmsgSaveTmpAdminTitle = 5
        EmsgSeasonNotSaved = 6
        EmsgSeasonNotSavedTitle = 7
    End Enum

    ''' <summary>
    ''' Deletes the folder path\code first. Only if that succeeds does it delete the season's
    ''' LocalINI and LocalDB copies under GLocalPath. If any step fails, the user decides whether
    ''' the caller should still treat the season as deleted.
    ''' </summary>
    Public Function Delete(ByRef season As GSeason) As Boolean
        Dim flagOK As Boolean

        LogFile.Log(TraceLevel.Info, String.Format("Delete season data ({0})", season.Code.Value))

        ' testSubDir is False, so only the drive and the root folder must be reachable. A season
        ' whose DB or INI subfolders are already gone can still be deleted.
        flagOK = IsSeasonAccessible(season, False)

        If flagOK Then flagOK = GGlobal.DeleteAllDirectory(season.path.Value & "\" & season.Code.Value)

        ' The local copies are removed only after the main folder is gone. Their own deletion
        ' results are ignored.
        If flagOK Then
            GGlobal.DeleteAllDirectory(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalINI\" & season.Code.Value)
            GGlobal.DeleteAllDirectory(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalDB\" & season.Code.Value)
        End If

        ' Au cas, ou les fichiers sont déjà effacés, laisser une deuxième chance
        If Not flagOK Then
            ' The user's answer becomes the result, so Yes returns True even though deletion
            ' failed. DefaultButton2 makes No the default, so pressing Enter keeps the failure.
            flagOK = MsgBox(GGlobal.MMessage.FindMessage(1, ELabel.EmsgSeasonNotDelete),
                            MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2,
                            GGlobal.MMessage.FindMessage(1, ELabel.EmsgSeasonNotDeleteTitle)) = MsgBoxResult.Yes
        End If

        Return flagOK
    End Function

    ''' <summary>
    ''' Brings a season's data into GCurrentPath, points an active season's paths and DSNs there,
    ''' and renames its SQL databases to the unsuffixed names. It returns False at the first failing
    ''' step, and any earlier steps stay done.
    ''' </summary>
    Public Function SetCurrent(season As GSeason) As Boolean

        ' The comparison ignores case, so D:\Data and d:\data count as the same folder. The check
        ' matters because MoveSeason clears the destination before copying, so moving a folder
        ' onto itself would wipe its data.
        If UCase$(season.GetDataPath()) <> UCase$(UpgradeSupport.GBasicGBGlobal_definst.GB.GCurrentPath) Then
            If Not MoveSeason(season, UpgradeSupport.GBasicGBGlobal_definst.GB.GCurrentPath, GDeclaration.MoveSeasonMode.SetCurrent) Then Return False
        End If

        If season.isActive Then
            If Not ChangeGPath(UpgradeSupport.GBasicGBGlobal_definst.GB.GCurrentPath) Then Return False
            If Not ChangeDSN(season.Code.Value, UpgradeSupport.GBasicGBGlobal_definst.GB.GCurrentPath) Then Return False
            ' Shared databases point at GSharedPath here. CloseCurrent instead points them at the
            ' season's own archive folder.
            If Not ChangeDSN_SharedDB(UpgradeSupport.GDataGDGlobal_definst.GD.GSharedPath) Then Return False
        End If


        ' This runs for inactive seasons too. It renames each base from <base><company>_<code> to
        ' <base><company>.
        If Not RenameSQLAccountInvoicing(season, GDeclaration.MoveSeasonMode.SetCurrent) Then Return False


        Return True
    End Function

    ''' <summary>
    ''' Does the reverse of SetCurrent. It wipes the shared database, optionally clears shift
    ''' folders, and moves the data to path\code. For an active season it points GPath, the season
    ''' DSNs and the shared DSNs at that folder. Finally it renames the SQL bases to their
    ''' season-suffixed names.
    ''' </summary>
    Public Function CloseCurrent(season As GSeason, clearAllCS As Boolean) As Boolean
        ' L'espace partagé étant condamné, effacer toutes les données dedans
        UpgradeSupport.GSaleGSLGlobal_definst.GSL.ConnectDB
        ' The ResetSharedDB result is only logged and does not stop the close. The call sits
        ' between ConnectDB and DisconnectDB.
        Dim flagOK As Boolean = UpgradeSupport.GSaleGSLGlobal_definst.GSL.ResetSharedDB(True)
        UpgradeSupport.GSaleGSLGlobal_definst.GSL.DisconnectDB
        LogFile.LogStatus(TraceLevel.Info, "Reset shared data", flagOK)

        ' The result is ignored. When clearAll is False, the call only enumerates folders.
        ClearCashStates(clearAllCS)

        ' CloseCurrent mode makes MoveSeason remove the source root if it ends up empty.
        If Not MoveSeason(season, season.path.Value & "\" & season.Code.Value, GDeclaration.MoveSeasonMode.CloseCurrent) Then Return False


        If season.isActive Then
            If Not ChangeGPath(season.path.Value & "\" & season.Code.Value) Then Return False
            If Not ChangeDSN(season.Code.Value, season.path.Value & "\" & season.Code.Value) Then Return False
            If Not ChangeDSN_SharedDB(season.path.Value & "\" & season.Code.Value) Then Return False
        End If

        If Not RenameSQLAccountInvoicing(season, GDeclaration.MoveSeasonMode.CloseCurrent) Then Return False

        Return True

    End Function
    ''' <summary>
    ''' Builds a new season folder from the model folders under G7Path. It copies INI files and the
    ''' *.mdb files, stores the client's language, drops the admin-only files, and writes label and
    ''' code to GSeason.ini.
    ''' </summary>
    Public Function Create(ByRef season As GSeason) As Boolean
        Dim flagOK As Boolean

        LogFile.Log(TraceLevel.Info, "Create season data")
        flagOK = UpgradeSupport.GBasicGBGlobal_definst.GB.MakeDirectory(season.path.Value & "\" & season.Code.Value)
        ' Exit Function leaves the result at its Boolean default, so the method returns False only
        ' when the folder cannot be created. Copy and delete failures later on do not change the
        ' result.
        If Not flagOK Then Exit Function

        GGlobal.CopyAllDirectory(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\ModelINI", season.path.Value & "\" & season.Code.Value & "\INI")
        GGlobal.CopyFilesInDirectory(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\ModelDB", season.path.Value & "\" & season.Code.Value & "\DB", "*.mdb")

        'copying the client's language setting to the season folder
        LogFile.Log(TraceLevel.Verbose, $"Update Language ({UpgradeSupport.GBasicGBGlobal_definst.GB.Language})")
        ' Points the global GB.Config at the new season's GBasic.ini, so the WriteString below
        ' writes the Language key there.
        UpgradeSupport.GBasicGBGlobal_definst.GB.Config.Init(UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(season.path.Value & "\" & season.Code.Value, "ini\GBasic.ini"))
        UpgradeSupport.GBasicGBGlobal_definst.GB.Config.WriteString("Database", "Language", UpgradeSupport.GBasicGBGlobal_definst.GB.Language)

        ' The GAdmin and GUIAdmin INI files and GAdmin.mdb, copied from the models, are removed
        ' from the new season.
        GGlobal.DeleteFile(season.path.Value & "\" & season.Code.Value & "\INI\GAdmin.ini")
        GGlobal.DeleteFile(season.path.Value & "\" & season.Code.Value & "\INI\GUIAdmin.ini")
        GGlobal.DeleteFile(season.path.Value & "\" & season.Code.Value & "\DB\GAdmin.mdb")

        ' Writes the label and code into GSeason.ini and also sets GB.ActiveSeasonLabel.
        Me.UpdateGSeasonINI(season)

        Return flagOK
    End Function
    ''' <summary>
    ''' Walks each subdirectory of GCurrentPath\DB. When clearAll is True it empties each one with
    ''' DeleteDirInDirectory. A runtime error jumps to Error_, which returns False and records the
    ''' class and method in GGlobal.GADMI.Error.
    ''' </summary>
    Private Function ClearCashStates(ByRef clearAll As Boolean) As Boolean
        Dim dirEnum As GDirectory
        Dim dirName As String
        Dim flagOK As Boolean

        dirEnum = New GDirectory
        dirName = ""

        ' The On Error GoTo covers the whole enumeration, so an error on any subdirectory stops
        ' the loop.
        On Error GoTo Error_

        '---
        ' Clear all files
        '---
        If clearAll Then LogFile.Log(TraceLevel.Info, "Clear shift files")

        dirEnum.Root = UpgradeSupport.GBasicGBGlobal_definst.GB.GCurrentPath & "\DB"

        flagOK = dirEnum.FindFirstSubDirectory(dirName)
        While flagOK
            If clearAll Then GGlobal.DeleteDirInDirectory(dirName)
            flagOK = dirEnum.FindNextSubDirectory(dirName)
        End While

        ' Returning before the label keeps the normal path from falling into the error handler.
        Return True
Error_:
        ClearCashStates = False
        GGlobal.GADMI.Error.Class = "GMFileSeason"
        GGlobal.GADMI.Error.Method = "ClearCashStates"
        GGlobal.GADMI.Error.Info = ""
    End Function
    ''' <summary>
    ''' Copies the INI, DB, Secteurs, History and Transmission\UserModel folders from the season's
    ''' data path to dest, after clearing them in dest. Once every copy succeeds, it deletes those
    ''' folders and the runtime folders from the source. If a copy fails, dest is cleared again and
    ''' the source is left untouched. Protected databases are saved beforehand and restored at the
    ''' end in both cases.
    ''' </summary>
    Public Function MoveSeason(ByRef season As GSeason, ByRef dest As String, ByVal mode As GDeclaration.MoveSeasonMode) As Boolean
        Dim flagOK As Boolean
        Dim seasonDir As String
        Dim protectedDbFiles As List(Of String)
        Dim tmpDir As String = ""
        Dim deleteRoot As Boolean = False
        Dim deleteAdmin As Boolean = False

        flagOK = True
        seasonDir = season.GetDataPath()

        ' ChangeTarget also moves the Admin folder and may remove the source root. CloseCurrent
        ' may remove the root but keeps Admin. SetCurrent and any other mode keep both.
        Select Case mode
            Case GDeclaration.MoveSeasonMode.ChangeTarget
                deleteRoot = True
                deleteAdmin = True

            Case GDeclaration.MoveSeasonMode.CloseCurrent
                deleteRoot = True

        End Select


        ' Checks the source season, including its DB and INI subfolders, then the destination
        ' drive with write access, then creates dest. Nothing is touched until all three pass.
        If flagOK Then flagOK = IsSeasonAccessible(season)
        If flagOK Then flagOK = IsDriveAccessible(dest, True, True)
        If flagOK Then flagOK = UpgradeSupport.GBasicGBGlobal_definst.GB.MakeDirectory(dest)
        If Not flagOK Then Return False

        ' This must run before DeleteData. It backs up protected database files that live under
        ' either DB folder and sets tmpDir by reference for the restore step.
        protectedDbFiles = CopyAllProtected(seasonDir, dest, tmpDir)

        LogFile.Log(TraceLevel.Info, $"Clean destination path [{dest}]")
        ' Clears the data folders in dest so files from an earlier occupant do not mix with the
        ' copied season. Its errors are swallowed.
        DeleteData(dest)
        LogFile.Log(TraceLevel.Info, $"Copy season data to [{dest}]")
        If flagOK Then flagOK = GGlobal.CopyAllDirectory(seasonDir, dest, "INI")
        If flagOK Then flagOK = GGlobal.CopyAllDirectory(seasonDir, dest, "DB")
        If flagOK Then flagOK = GGlobal.CopyAllDirectory(seasonDir, dest, "Secteurs")
        If flagOK Then flagOK = GGlobal.CopyAllDirectory(seasonDir, dest, "History")
        If flagOK Then flagOK = GGlobal.CopyAllDirectory(seasonDir, dest, "Transmission\UserModel")
        ' The Admin folder is copied only in ChangeTarget mode, the only mode that sets
        ' deleteAdmin.
        If deleteAdmin Then If flagOK Then flagOK = GGlobal.CopyAllDirectory(seasonDir, dest, "Admin")

        If flagOK Then
            '---
            ' Delete root content
            '---
            LogFile.Log(TraceLevel.Info, $"Delete root content in [{seasonDir}]")
            ' The source is deleted only after every copy succeeded, so the data always exists in
            ' at least one of the two places.
            GGlobal.DeleteAllDirectory(seasonDir & "\DB")
            GGlobal.DeleteAllDirectory(seasonDir & "\INI")
            GGlobal.DeleteAllDirectory(seasonDir & "\Secteurs")
            GGlobal.DeleteAllDirectory(seasonDir & "\History")
            GGlobal.DeleteAllDirectory(seasonDir & "\Transmission\UserModel")
            GGlobal.DeleteAllDirectory(seasonDir & "\Worktrans")
            GGlobal.DeleteAllDirectory(seasonDir & "\Supervision")
            GGlobal.DeleteAllDirectory(seasonDir & "\SupervisionAutomat")
            GGlobal.DeleteAllDirectory(seasonDir & "\TraceCompilation")

            If deleteAdmin Then GGlobal.DeleteAllDirectory(seasonDir & "\Admin")

            ' The root is removed only when nothing is left in it. For example, in CloseCurrent a
            ' stray file in the season folder keeps the root in place.
            If deleteRoot AndAlso
               Directory.GetFiles(seasonDir).Length = 0 AndAlso
               Directory.GetDirectories(seasonDir).Length = 0 Then
                LogFile.Log(TraceLevel.Info, $"Delete (empty) root directory [{seasonDir}]")
                GGlobal.DeleteAllDirectory(seasonDir)
            End If

        Else
            LogFile.Log(TraceLevel.Info, $"Undo copy to destination path [{dest}]")
            ' Rolls back the partial copy by deleting the same folder list from dest. The source
            ' is untouched on this path.
            Me.DeleteData(dest)
        End If

        ' Runs on both the success and failure paths, after the deletions. A protected file at
        ' seasonDir\DB\name.mdb is copied back and its folder recreated, even though the source DB
        ' folder was just deleted.
        RestoreAllProtected(tmpDir, protectedDbFiles)

        Return flagOK
    End Function

    ''' <summary>
    ''' Recursively deletes six data subfolders of dest. On Error Resume Next makes a missing folder
    ''' or a locked file skip silently, so the caller never sees an error.
    ''' </summary>
    Private Sub DeleteData(dest As String)

        On Error Resume Next

        Directory.Delete($"{dest}\INI", True)
        Directory.Delete($"{dest}\DB", True)
        Directory.Delete($"{dest}\Secteurs", True)
        Directory.Delete($"{dest}\History", True)
        Directory.Delete($"{dest}\Transmission\UserModel", True)
        Directory.Delete($"{dest}\Worktrans", True)

    End Sub

    ''' <summary>
    ''' Points the application at a season. It checks that GPath is reachable, switches GPath and
    ''' the DSNs to the season's data path, and runs the two version tools in turn. For Salon cash
    ''' desks it rewrites the season label. Last, it clears the last ticket number in the registry.
    ''' </summary>
    Public Function Activate(ByRef season As GSeason) As Boolean
        Dim flagOK As Boolean
        Dim flagProcess As Integer
        Dim newpath As String

        newpath = ""

        '---
        ' Check base path accessibility
        '---
        flagOK = IsDataPathAccessible(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath)

        '---
        ' Set path
        '---
        newpath = season.GetDataPath()
        ' Accessibility was checked on GPath as it stood before this change, not on newpath.
        If flagOK Then flagOK = ChangeGPath(newpath)

        '---
        ' Set DSN in ini files (GSale, GData, GeskiExp, GAdmin, GUIAdmin, GUISale, GDevice & Export/Import)
        '---
        If flagOK Then flagOK = ChangeDSN(season.Code.Value, newpath)
        If flagOK Then
            ' For a season with shared status, the shared DSNs go to GSharedPath. Otherwise they
            ' point at the season's own DB folder.
            If season.Status.Value = GDeclaration.EnumSeasonStatus.E_SS_Shared Then
                flagOK = ChangeDSN_SharedDB(UpgradeSupport.GDataGDGlobal_definst.GD.GSharedPath)
            Else
                flagOK = ChangeDSN_SharedDB(newpath)
            End If
        End If

        If flagOK Then
            ' Shell returns a process id, and WaitForEndOfProcess blocks on it, so GVersion starts
            ' only after G7Version exits. Exit codes are not checked, so flagOK is unchanged.
            flagProcess = Shell(GGBasic.GetExePath() + "\G7Version.exe -admin", AppWinStyle.NormalFocus)
            UpgradeSupport.GBasicGBGlobal_definst.GB.FSystem.WaitForEndOfProcess(flagProcess)
        End If
        If flagOK Then
            flagProcess = Shell(GGBasic.GetExePath() + "\GVersion.exe -admin", AppWinStyle.NormalFocus)
            UpgradeSupport.GBasicGBGlobal_definst.GB.FSystem.WaitForEndOfProcess(flagProcess)
        End If

        ' And evaluates TypeCodeIs even when flagOK is False. UpdateCode False writes only the
        ' label and keeps the Code already in GSeason.ini.
        If flagOK And GGlobal.GADMI.CashDesk.TypeCodeIs(GDevice.GCashDeskDeclaration.E_TC_Salon) Then
            UpdateGSeasonINI(season, False)
        End If

        If flagOK Then
            flagOK = GGlobal.CleanLastTicketNumberInRegistry
        End If

        Return flagOK
    End Function
    ''' <summary>
    ''' Builds a new season from a model season. It copies the INI, mdb, user model and local
    ''' folders, resets GSale.mdb and GuiSale.mdb from the templates, and copies invoicing data. It
    ''' then shifts the calendar periods in GData.mdb by the gap between the two start dates, clips
    ''' them to the new end date, and clears the last ticket number in the new folder's GDevice
    ''' database.
    ''' </summary>
    Public Function CreateFrom(ByRef SNew As GSeason, ByRef SModel As GSeason) As Boolean
        Dim flagOK As Boolean
        Dim file As String
        Dim path As String = ""
        Dim db As Collection = New Collection
        Dim pathDest As String
        Dim pathSrc As String
        Dim pathInv As String
        Dim gmdb As GMDBDAO

        LogFile.Log(TraceLevel.Info, $"Create season data from {SModel.Code.Value}")

        ' Exit Function returns False, its Boolean default, when the model's data path, DB or INI
        ' folder is unreachable.
        If Not IsSeasonAccessible(SModel) Then Exit Function

        pathDest = SNew.path.Value & "\" & SNew.Code.Value
        ' An active model is read from GB.GPath, where its live data sits. IIf evaluates both
        ' arguments, so SModel.GetDataPath is called either way.
        pathSrc = IIf(SModel.isActive, UpgradeSupport.GBasicGBGlobal_definst.GB.GPath, SModel.GetDataPath)
        flagOK = UpgradeSupport.GBasicGBGlobal_definst.GB.MakeDirectory(pathDest)


        If flagOK Then
            GGlobal.CopyAllDirectory(pathSrc, pathDest, "INI")
            ' Runs after the INI copy, so the model's GSeason.ini is overwritten with SNew's label
            ' and code. The file is found through SNew.GetDataPath.
            UpdateGSeasonINI(SNew)
            GGlobal.CopyFilesInDirectory(pathSrc & "\DB", pathDest & "\DB", "*.mdb")
            GGlobal.CopyAllDirectory(pathSrc, pathDest, "Transmission\UserModel")
            flagOK = GGlobal.CopyAllDirectory(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalINI\" & SModel.Code.Value, UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalINI\" & SNew.Code.Value)
            flagOK = GGlobal.CopyAllDirectory(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalDB\" & SModel.Code.Value, UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalDB\" & SNew.Code.Value)
            ' Overwrites the GSale.mdb copied from the model with the blank template, so the new
            ' season starts without the model's sales data.
            GGlobal.CopyFile(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\ModelDB\GSale.mdb", pathDest & "\DB\GSale.mdb")
            ' With SQL invoicing, only configuration tables go into a fresh GInvoicing.mdb.
            ' Otherwise each company's GInvoicing.mdb file is copied and passed to CleanInvoicing.
            If GGlobal.IsInvoicingSQL(pathSrc, path) Then
                pathInv = pathDest & "\DB"
                flagOK = CopyConfInvoicing(pathSrc, pathInv)
            Else
                Dim src As String = pathSrc & "\DB"
                pathInv = pathDest & "\DB"
                flagOK = CopyInvoicing(src, pathInv)
            End If
        End If

        If flagOK Then
            ' Runs only when the invoicing copy succeeded. It puts a template GuiSale.mdb into the
            ' new local DB folder.
            GGlobal.CopyFile(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\ModelLocalDB\GuiSale.mdb", UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalDB\" & SNew.Code.Value & "\GuiSale.mdb")
        End If


        '---
        ' Ajuste les périodes commerciales en fin de SAISON
        '---
        If flagOK Then
            Dim delta As Integer

            gmdb = New GMDBDAO
            file = pathDest & "\DB\GData.mdb"

            flagOK = gmdb.Init(file, False)

            ' The transaction makes the period shift and the Config update commit or roll back
            ' together, through EndTransaction(flagOK).
            If flagOK Then gmdb.BeginTransaction()
            '---
            ' Translate Period
            '---
            If flagOK Then
                ' delta is the day gap between the two start dates. For example, a model starting
                ' on day D and a new season starting on D+364 give delta 364.
                delta = DateDiff(DateInterval.Day, SModel.StartDate.Value, SNew.StartDate.Value)
                flagOK = Me.TranslateAllPeriods(gmdb, delta, New GBasic.GBDate(SNew.EndDate.Value))
            End If

            '---
            ' Update Config
            '---
            If flagOK Then flagOK = Me.UpdateSeasonPeriod(gmdb, New GBasic.GBTimePeriod(SNew.StartDate, SNew.EndDate))

            gmdb.EndTransaction(flagOK)
            gmdb.Dispose()

        End If

        If flagOK Then
            ' Only reached when every earlier step succeeded.
            flagOK = GGlobal.CleanLastTicketNumberInGDeviceMDB(pathDest)
        End If

        Return flagOK
    End Function

    ''' <summary>
    ''' Shifts StartDate and EndDate of every Period row by nbDays. It then deletes rows starting at
    ''' or after the season end and clamps later end dates to the last second of the end day.
    ''' EndSeason is passed ByRef and is changed, so the caller's object ends up at that last
    ''' second.
    ''' </summary>
    Private Function TranslateAllPeriods(ByRef MDB As GBasic.GMDBDAO, ByRef nbDays As Integer, ByRef EndSeason As GBasic.GBDate) As Boolean
        Dim flagOK As Boolean
        Dim sql As String

        LogFile.Log(TraceLevel.Info, $"Translate calendar perdiods ({nbDays} days)")

        ' Adding one day and then subtracting one second turns end day E at 00:00 into E 23:59:59.
        ' A period shifted to start on E+1 is then deleted, and one ending on E+3 is clamped to E
        ' 23:59:59.
        EndSeason.Value = DateAdd(DateInterval.Day, 1, EndSeason.Value)
        EndSeason.Value = DateAdd(DateInterval.Second, -1, EndSeason.Value)

        ' The dateadd('d', n, field) syntax is the Access SQL form. The start and end columns are
        ' shifted in two statements, with the outer transaction covering both.
        sql = "UPDATE Period SET StartDate=dateadd('d'," & nbDays & ",Period.StartDate)"
        flagOK = MDB.ExecuteQuery(sql)

        If flagOK Then
            sql = "UPDATE Period SET EndDate=dateadd('d'," & nbDays & ",Period.EndDate)"
            flagOK = MDB.ExecuteQuery(sql)
        End If

        If flagOK Then
            ' The delete and the clamp run after the shift, so they compare the shifted dates.
            sql = "DELETE FROM Period WHERE StartDate >=" & EndSeason.DateTimeVBtoSQL(MDB.BaseType)
            flagOK = MDB.ExecuteQuery(sql)
        End If

        If flagOK Then
            sql = "UPDATE Period SET EndDate=" & EndSeason.DateTimeVBtoSQL(MDB.BaseType)
            sql = sql & " WHERE EndDate >" & EndSeason.DateTimeVBtoSQL(MDB.BaseType)
            flagOK = MDB.ExecuteQuery(sql)
        End If

        Return flagOK
    End Function
    ''' <summary>
    ''' The UPDATE has no WHERE clause, so every Config row receives the period. StartDate is
    ''' written as a date, and EndDate as a date and time.
    ''' </summary>
    Private Function UpdateSeasonPeriod(ByRef MDB As GBasic.GMDBDAO, ByVal period As GBasic.GBTimePeriod) As Boolean
        Dim sql As String

        sql = "UPDATE Config SET "
        sql = sql & " StartDate=" & period.StartDate.DateVBtoSQL(MDB.BaseType)
        sql = sql & " ,EndDate=" & period.EndDate.DateTimeVBtoSQL(MDB.BaseType)

        Return MDB.ExecuteQuery(sql)
    End Function

    ''' <summary>
    ''' With testSubDir True, the DB and INI subfolders of the season's data path must also be
    ''' reachable.
    ''' </summary>
    Friend Shared Function IsSeasonAccessible(season As GSeason, Optional testSubDir As Boolean = True) As Boolean
        Return IsDataPathAccessible(season.GetDataPath, testSubDir)
    End Function

    ''' <summary>
    ''' Checks in order the drive, the folder, DB and INI, and stops at the first failure.
    ''' </summary>
    Friend Shared Function IsDataPathAccessible(dataPath As String, Optional testSubDir As Boolean = True) As Boolean
        Dim flagOK As Boolean

        flagOK = IsDriveAccessible(dataPath)

        If flagOK Then flagOK = UpgradeSupport.GBasicGBGlobal_definst.GB.DirIsAccessible(dataPath, False)
        If flagOK AndAlso testSubDir Then
            If (flagOK) Then flagOK = UpgradeSupport.GBasicGBGlobal_definst.GB.DirIsAccessible($"{dataPath}\DB", False)
            If (flagOK) Then flagOK = UpgradeSupport.GBasicGBGlobal_definst.GB.DirIsAccessible($"{dataPath}\INI", False)
        End If

        Return flagOK
    End Function

    ''' <summary>
    ''' The drive is taken from the first three characters, so D:\Seasons\X gives D:\. Remote drives
    ''' skip the check and return True.
    ''' </summary>
    Friend Shared Function IsDriveAccessible(ByRef path As String, Optional ByRef testWriteAccess As Boolean = False, Optional ByRef alwaysAskDisk As Boolean = True) As Boolean
        Dim myDrive As GDrive
        Dim flagOK As Boolean

        myDrive = New GDrive
        flagOK = True

        myDrive.Value = Left(path, 3)
        If Not myDrive.IsRemote Then flagOK = myDrive.IsAccessible(testWriteAccess, alwaysAskDisk, False)
        Return flagOK
    End Function

    ''' <summary>
    ''' For each immediate subfolder of root that holds a GInvoicing.mdb, creates a folder of the
    ''' same name under dest, copies the file over any existing one, and runs CleanInvoicing on the
    ''' copy. Subfolders without the file are skipped. With none at all, the result stays True.
    ''' </summary>
    Private Function CopyInvoicing(ByRef root As String, ByRef dest As String) As Boolean
        Dim dirEnum As GDirectory
        Dim flagOK As Boolean
        Dim flagSubDir As Boolean
        Dim dirName As String
        Dim file As GBasicFile

        dirEnum = New GDirectory
        flagOK = True
        dirName = ""
        file = New GBasicFile

        dirEnum.Root = root
        flagSubDir = dirEnum.FindFirstSubDirectoryWithoutPath(dirName)
        While flagSubDir
            ' Dir returns an empty string when the file does not exist.
            If Dir(root & "\" & dirName & "\GInvoicing.mdb") <> "" Then
                UpgradeSupport.GBasicGBGlobal_definst.GB.MakeDirectory(dest & "\" & dirName)
                file.Path = root & "\" & dirName & "\GInvoicing.mdb"
                flagOK = file.Copy(dest & "\" & dirName & "\GInvoicing.mdb", True)
                flagOK = GGlobal.CleanInvoicing(dest & "\" & dirName & "\GInvoicing.mdb")
            End If
            flagSubDir = dirEnum.FindNextSubDirectoryWithoutPath(dirName)
        End While

        Return flagOK
    End Function
    ''' <summary>
    ''' Writes the season label, and the code when UpdateCode is set, into the [Season] section of
    ''' GSeason.ini under the data path. The result reflects only the label write, because the code
    ''' write's result is ignored.
    ''' </summary>
    Public Function UpdateGSeasonINI(ByRef season As GSeason, Optional ByRef UpdateCode As Boolean = True) As Boolean
        Dim config As GConfig
        Dim flagOK As Boolean
        Dim seasonDir As String

        config = New GConfig
        flagOK = True
        seasonDir = season.GetDataPath()

        config.Init(seasonDir & "\INI\GSeason.ini")

        If flagOK Then
            LogFile.Log(TraceLevel.Verbose, $"Update season label in [{seasonDir & "\INI\GSeason.ini"}]")
            flagOK = config.WriteString("Season", "Label", season.Label.Value)
        End If

        If flagOK Then
            ' The global ActiveSeasonLabel takes the label of whichever season is passed, active
            ' or not.
            UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonLabel = season.Label.Value
        End If

        If flagOK And UpdateCode Then
            LogFile.Log(TraceLevel.Verbose, $"Update season code in [{seasonDir & "\INI\GSeason.ini"}]")
            config.WriteString("Season", "Code", season.Code.Value)
        End If

        Return flagOK
    End Function

    ''' <summary>
    ''' Sets the path in GG7 first and mirrors it into GB.GPath only if no exception occurred. On
    ''' failure it records the message, method and path in GGlobal.GADMI.Error. ChangeGCurrentPath
    ''' and ChangeGSharedPath follow the same pattern.
    ''' </summary>
    Public Function ChangeGPath(ByVal newpath As String) As Boolean
        Dim flagOK As Boolean
        flagOK = True

        Try
            GBasicCS.GG7.SetGPath(newpath)
        Catch ex As Exception
            flagOK = False
            GGlobal.GADMI.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ERROR_SystemError, Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, newpath, "", 0, "")
        End Try

        If flagOK Then UpgradeSupport.GBasicGBGlobal_definst.GB.GPath = newpath
        LogFile.LogStatus(TraceLevel.Info, $"Update GPath to [{newpath}]", flagOK)
        Return flagOK
    End Function

    Public Function ChangeGCurrentPath(ByVal newpath As String) As Boolean
        Dim flagOK As Boolean
        flagOK = True

        Try
            GBasicCS.GG7.SetGCurrentPath(newpath)
        Catch ex As Exception
            flagOK = False
            GGlobal.GADMI.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ERROR_SystemError, Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, newpath, "", 0, "")
        End Try

        If flagOK Then UpgradeSupport.GBasicGBGlobal_definst.GB.GCurrentPath = newpath
        LogFile.LogStatus(TraceLevel.Info, $"Update GCurrentPath to [{newpath}]", flagOK)
        Return flagOK
    End Function

    Public Function ChangeGSharedPath(ByVal newpath As String) As Boolean
        Dim flagOK As Boolean
        flagOK = True

        Try
            GBasicCS.GG7.SetGSharedPath(newpath)
        Catch ex As Exception
            flagOK = False
            GGlobal.GADMI.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ERROR_SystemError, Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, newpath, "", 0, "")
        End Try

        Try
            ' The service pack folder is created even when SetGSharedPath failed, and any
            ' exception here is ignored.
            Directory.CreateDirectory(GBasicCS.GG7.GetServicePackFolder())
        Catch
            ' Ne rien faire si le répertoire existe déjà
        End Try

        If flagOK Then UpgradeSupport.GDataGDGlobal_definst.GD.GSharedPath = newpath
        LogFile.LogStatus(TraceLevel.Info, $"Update GSharedPath to [{newpath}]", flagOK)
        Return flagOK
    End Function

    ''' <summary>
    ''' Reads the SharedDB section of GGlobal.config. For each key naming an Access DSN, it keeps
    ''' the file name from the DSN's current DBQ, rebases it to newpath\DB and saves it. Unknown
    ''' DSNs are skipped and save failures are only logged, so the method always returns True.
    ''' </summary>
    Public Function ChangeDSN_SharedDB(ByVal newpath As String) As Boolean
        Dim DSN As GDsn
        Dim name As GBString
        Dim size As Short
        Dim name_ As String()
        Dim DBPath_ As String()
        Dim i As Short

        DSN = New GDsn
        name = New GBString


        If GGlobal.config.ReadSection("SharedDB", size, name_, DBPath_) Then
            For i = 0 To size - 1
                If DSN.Find(name_(i), GBasic.GDeclaration.EDBDriverType.GDBDRIVER_Access) Then

                    name.Value = (DSN.AccessDBQ)

                    ' Right keeps the characters after the last backslash. If that backslash is at
                    ' position 8 of a 13-character path, the 5 characters after it, the file name,
                    ' are kept.
                    DSN.InitAccess(name_(i), newpath & "\DB\" & Right(name.Value, Len(name.Value) - name.LastPosition("\", CompareMethod.Binary)))
                    Me.SaveDSN(DSN, GBasic.GDeclaration.EDBDriverType.GDBDRIVER_Access)
                End If
            Next
        End If

        Return True
    End Function
    ''' <summary>
    ''' Same rebasing as ChangeDSN_SharedDB, but the list comes from the DSN section of
    ''' GLocalPath\Admin\GAdmin.ini. Here the entry values, not the keys, are used as DSN names. It
    ''' always returns True.
    ''' </summary>
    Public Function ChangeDSN(ByVal seasonCode As String, ByVal newpath As String) As Boolean
        Dim name As GBString
        Dim DSN As GDsn
        Dim config As GConfig
        Dim directory_ As GDirectory
        Dim size As Short
        Dim name_ As String()
        Dim DBPath_ As String()
        Dim i As Short

        name = New GBString
        DSN = New GDsn
        config = New GConfig
        directory_ = New GDirectory

        LogFile.Log(TraceLevel.Info, "Update all season DSN")
        ' A local GConfig is used, so GGlobal.config stays pointed at its own file.
        config.Init(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\Admin\GAdmin.ini")
        If config.ReadSection("DSN", size, name_, DBPath_) Then
            For i = 0 To size - 1
                If DSN.Find(DBPath_(i), GBasic.GDeclaration.EDBDriverType.GDBDRIVER_Access) Then

                    name.Value = (DSN.AccessDBQ)

                    DSN.InitAccess(DBPath_(i), newpath & "\DB\" & Right(name.Value, Len(name.Value) - name.LastPosition("\", CompareMethod.Binary)))
                    Me.SaveDSN(DSN, GBasic.GDeclaration.EDBDriverType.GDBDRIVER_Access)
                End If
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' After SetCurrent the data is already in GCurrentPath, so the INI files are read there. Other
    ''' modes read season.FullPath. Each subfolder of DB is taken as a company code, and both of its
    ''' bases are renamed. A False from either rename stops the loop and returns False.
    ''' </summary>
    Public Function RenameSQLAccountInvoicing(season As GSeason, mode As GDeclaration.MoveSeasonMode) As Boolean
        Dim sourcePath As String

        If mode = GDeclaration.MoveSeasonMode.SetCurrent Then
            sourcePath = UpgradeSupport.GBasicGBGlobal_definst.GB.GCurrentPath
        Else
            sourcePath = season.FullPath
        End If

        Dim dir As New DirectoryInfo(Path.Combine(sourcePath, "DB"))
        For Each subDir In dir.GetDirectories()
            Dim companyCode As String = subDir.Name

            ' Rename GAccountXXX and GInvoicingXXX bases on SQL server

            If Not RenameSqlBase(season, mode, sourcePath, companyCode, "GAccount") Then Return False
            If Not RenameSqlBase(season, mode, sourcePath, companyCode, "GInvoicing") Then Return False

        Next

        Return True

    End Function

    ''' <summary>
    ''' Reads DriverType (default ACCESS) and Server (default (local)) from
    ''' Ini\&lt;baseName&gt;.ini. For SQL bases, SetCurrent renames, for example, GAccount01_S1 to
    ''' GAccount01, and every other mode renames GAccount01 back to GAccount01_S1.
    ''' </summary>
    Private Function RenameSqlBase(season As GSeason, mode As GDeclaration.MoveSeasonMode, seasonPath As String, companyCode As String, baseName As String) As Boolean
        Dim sqlServer As String = ""
        Dim driver As String = ""
        Dim config As New GConfig

        config.Init(Path.Combine(seasonPath, "Ini", $"{baseName}.ini"))
        config.ReadString("Database", "DriverType", "ACCESS", driver, False)
        config.ReadString("Database", "Server", "(local)", sqlServer, False)

        ' A non-SQL driver or a blank Server value means there is nothing to rename, which counts
        ' as success.
        If driver <> "SQL" Or String.IsNullOrWhiteSpace(sqlServer) Then
            Return True
        End If

        Dim oldBaseName As String
        Dim newBaseName As String

        oldBaseName = $"{baseName}{companyCode}_{season.Code.Value}"
        newBaseName = $"{baseName}{companyCode}"

        Dim currentBaseName As String
        Dim futureBaseName As String

        If mode = GDeclaration.MoveSeasonMode.SetCurrent Then
            currentBaseName = oldBaseName
            futureBaseName = newBaseName
        Else
            currentBaseName = newBaseName
            futureBaseName = oldBaseName
        End If

        Dim sqlSrv As New GBasic.GSQLServer

        ' Connects with the global user name and password. A failed connection returns False and
        ' halts the company loop in RenameSQLAccountInvoicing.
        If Not sqlSrv.Connect(sqlServer, UpgradeSupport.GBasicGBGlobal_definst.GB.UserName, UpgradeSupport.GBasicGBGlobal_definst.GB.Password) Then
            LogFile.Log(TraceLevel.Warning, "RenameSqlBase - Connection to server {0} failed : {1}", sqlServer, UpgradeSupport.GBasicGBGlobal_definst.GB.Error.ToString)
            Return False
        End If

        ' A missing source database is logged as an error but returns True, so the remaining
        ' companies and bases are still processed.
        If Not sqlSrv.IsExistDatabase(currentBaseName) Then
            LogFile.Log(TraceLevel.Error, "RenameSqlBase <{0}> on server <{1}> : Database does not exist", currentBaseName, sqlServer)
            Return True
        End If

        If Not sqlSrv.RenameDatabase(currentBaseName, futureBaseName) Then
            LogFile.Log(TraceLevel.Error, "RenameSqlBase <{0}> to <{1}> on server <{2}> failed: {3}", currentBaseName, futureBaseName, sqlServer, UpgradeSupport.GBasicGBGlobal_definst.GB.Error.ToString)
            Return False
        End If

        LogFile.Log(TraceLevel.Info, "RenameSqlBase <{0}> to <{1}> on server <{2}> : Success", currentBaseName, futureBaseName, sqlServer)
        Return True

    End Function

    ''' <summary>
    ''' Saves the DSN and logs the outcome in a format suited to its driver type, then returns the
    ''' save result.
    ''' </summary>
    Private Function SaveDSN(ByVal DSN As GDsn, ByVal type As GBasic.GDeclaration.EDBDriverType) As Boolean
        Dim flagOK As Boolean
        flagOK = DSN.Save(False)
        Select Case type
            Case GBasic.GDeclaration.EDBDriverType.GDBDRIVER_Access
                LogFile.LogStatus(TraceLevel.Verbose, $"Update DSN {DSN.Name} to [{DSN.AccessDBQ}]", flagOK)
            Case GBasic.GDeclaration.EDBDriverType.GDBDRIVER_SQLServer
                LogFile.LogStatus(TraceLevel.Verbose, $"Update DSN {DSN.Name} to database {DSN.SQLDatabase} on server [{DSN.SQLServer}]", flagOK)
        End Select

        Return flagOK
    End Function

    ''' <summary>
    ''' Sets tmpDir to a folder under the system temp path named after GB.InternalRef. It lists each
    ''' protected Access DSN whose DBQ lies under path1\DB or path2\DB and copies that file into
    ''' tmpDir by its file name. A path is listed before its copy is tried, and copy errors are
    ''' swallowed.
    ''' </summary>
    Private Function CopyAllProtected(ByVal path1 As String, ByVal path2 As String, ByRef tmpDir As String) As List(Of String)
        Dim result As New List(Of String)

        Dim ProtectedList As GDsn = New GDsn
        Dim size As Short
        Dim Protected_ As String()
        Dim Range_ As String()
        Dim i As Short
        Dim result_ As List(Of String) = New List(Of String)
        Dim sourceFile As FileInfo

        tmpDir = Path.Combine(Path.GetTempPath, UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef)

        If GGlobal.config.ReadSection("ProtectedDB", size, Protected_, Range_) Then
            Directory.CreateDirectory(tmpDir)
            For i = 0 To size - 1
                If ProtectedList.Find(Protected_(i), GBasic.GDeclaration.EDBDriverType.GDBDRIVER_Access) Then
                    sourceFile = New FileInfo(ProtectedList.AccessDBQ)
                    Try
                        ' The test is a case-insensitive prefix match on the full DB folder path
                        ' of either side.
                        If ProtectedList.AccessDBQ.ToUpper.StartsWith(Path.Combine(path1, "DB").ToUpper) _
                            Or ProtectedList.AccessDBQ.ToUpper.StartsWith(Path.Combine(path2, "DB").ToUpper) Then
                            result_.Add(ProtectedList.AccessDBQ)
                            File.Copy(ProtectedList.AccessDBQ, Path.Combine(tmpDir, sourceFile.Name), True)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next
        End If
        Return result_
    End Function

    ''' <summary>
    ''' Copies each saved file back to its original full path, recreating the folder first, then
    ''' deletes tmpDir. Files with no saved copy are skipped. Any exception ends the restore and is
    ''' swallowed.
    ''' </summary>
    Private Sub RestoreAllProtected(tmpDir As String, protectedFiles As List(Of String))

        If String.IsNullOrEmpty(tmpDir) Then Return

        Try
            For Each fic In protectedFiles
                Dim sourceFile As FileInfo = New FileInfo(fic)
                If File.Exists(Path.Combine(tmpDir, sourceFile.Name)) Then
                    Directory.CreateDirectory(sourceFile.DirectoryName)
                    File.Copy(Path.Combine(tmpDir, sourceFile.Name), fic, True)
                End If
            Next

            Directory.Delete(tmpDir, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens a GMDB for each protected Access DSN, using the entry key as its name. Each database
    ''' is added to DBlist before Init, so the caller holds it even when Init fails. The loop stops
    ''' at the first failure, and a section that cannot be read returns False.
    ''' </summary>
    Private Function OpenAllProtected(ByRef DBlist As Collection) As Boolean
        Dim flagOK As Boolean
        Dim db As GMDB
        Dim ProtectedList As GDsn
        Dim size As Short
        Dim Protected_ As String()
        Dim Range_ As String()
        Dim i As Short

        db = Nothing
        ProtectedList = New GDsn
        flagOK = GGlobal.config.ReadSection("ProtectedDB", size, Protected_, Range_)

        If flagOK Then
            For i = 0 To size - 1
                If ProtectedList.Find(Protected_(i), GBasic.GDeclaration.EDBDriverType.GDBDRIVER_Access) Then
                    db = New GMDB
                    DBlist.Add(db)
                    flagOK = db.Init(Protected_(i))
                    If Not flagOK Then Exit For
                End If
            Next
        End If

        Return flagOK
    End Function

    ''' <summary>
    ''' Concatenates DB\ plus the file name of each protected Access DSN, with no separator between
    ''' entries. For example, a.mdb and b.mdb give DB\a.mdbDB\b.mdb.
    ''' </summary>
    Private Function GetExcudeFollowingProtected() As String
        Dim rslt As String

        rslt = ""
        Dim ProtectedList As GDsn = New GDsn
        Dim size As Short
        Dim Protected_ As String()
        Dim Range_ As String()
        Dim i As Short
        Dim file As GBasicFile

        file = New GBasicFile
        If GGlobal.config.ReadSection("ProtectedDB", size, Protected_, Range_) Then
            For i = 0 To size - 1
                If ProtectedList.Find(Protected_(i), GBasic.GDeclaration.EDBDriverType.GDBDRIVER_Access) Then
                    file.Path = ProtectedList.AccessDBQ
                    rslt = rslt & "DB\" & file.GetName
                End If
            Next
        End If
        Return rslt
    End Function

    ''' <summary>
    ''' Reads the GData database from root\Ini\GData.ini and requires exactly one Company row. It
    ''' opens that company's invoicing base, named by the GInvoicing entry plus the trimmed code. It
    ''' copies the template GInvoicing.mdb into dest\&lt;code&gt;, reaches it through a temporary
    ''' DSN tmpinv, and copies four configuration tables and the logos into it. Zero or several
    ''' companies return False.
    ''' </summary>
    Private Function CopyConfInvoicing(ByRef root As String, ByRef dest As String) As Boolean
        Dim dir As GDirectory
        Dim flagOK As Boolean
        Dim file As GBasicFile
        Dim config As GConfig
        Dim datadb As String = ""
        Dim code As String
        Dim dataType As String = ""
        Dim srcgInvoicing As GMDB
        Dim dstgInvoicing As GMDB
        Dim sql As String
        Dim rset As GBasic.GMDBResultSet
        Dim DSNtmp As GDsn
        Dim type As GBasic.GDeclaration.EDBDriverType
        Dim t As GBasic.GBString
        Dim bytes() As Byte
        Dim where As String
        Dim Rows As DataTable

        dir = New GDirectory
        file = New GBasicFile
        config = New GConfig
        srcgInvoicing = New GMDB
        dstgInvoicing = New GMDB
        DSNtmp = New GDsn

        config.Init(root & "\Ini\GData.ini")
        flagOK = config.ReadString("Database", "GData", "", datadb, False)
        If flagOK Then
            flagOK = config.ReadString("Database", "DriverType", "", dataType, False)
        End If
        If flagOK Then flagOK = srcgInvoicing.Init(datadb)

        sql = "SELECT Code FROM Company"
        Rows = New DataTable
        flagOK = srcgInvoicing.ExecuteQueryWithResultNoNbr(sql, Rows)
        If flagOK AndAlso Rows.Rows.Count = 1 Then
            code = Rows.Rows(0)("Code")

            srcgInvoicing.Dispose()
            srcgInvoicing = New GMDB
            config.Init(root & "\Ini\GInvoicing.ini")
            flagOK = config.ReadString("Database", "GInvoicing", "", datadb, False)
            If flagOK Then
                ' The source base name is the value read from GInvoicing.ini with the trimmed
                ' company code appended.
                datadb = datadb & Trim(code)
            End If

            If flagOK Then flagOK = srcgInvoicing.Init(datadb)

            'Creation du fichier .mdb
            If flagOK Then
                UpgradeSupport.GBasicGBGlobal_definst.GB.MakeDirectory(dest & "\" & Trim(code))
                file.Path = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\modeldb\GInvoicing.mdb"
                flagOK = file.Copy(dest & "\" & Trim(code) & "\GInvoicing.mdb", True)
            End If
            If flagOK Then
                type = GBasic.GDeclaration.EDBDriverType.GDBDRIVER_Access
                ' The tmpinv DSN is created only when it is not already registered. It is deleted
                ' at the end of the success branch.
                flagOK = DSNtmp.Find("tmpinv", type)
                If Not flagOK Then
                    DSNtmp.InitAccess("tmpinv", dest & "\" & Trim(code) & "\GInvoicing.mdb")
                    flagOK = DSNtmp.AddNew(False)
                End If
            End If

            If flagOK Then flagOK = dstgInvoicing.Init("tmpinv")

            If flagOK Then flagOK = Me.CopyTable("Config", srcgInvoicing, dstgInvoicing)

            If flagOK Then flagOK = Me.CopyTable("GroupConfig", srcgInvoicing, dstgInvoicing)

            If flagOK Then flagOK = Me.CopyTable("PaymentDateCalculation", srcgInvoicing, dstgInvoicing)

            If flagOK Then flagOK = Me.CopyTable("StartPaymentDateCalculation", srcgInvoicing, dstgInvoicing)

            ' Logo bytes are written with UpdateBlob, one Config row at a time, matched by
            ' CompanyCode. This happens after CopyTable has inserted the rows. Rows whose logo is
            ' NULL are skipped.
            If flagOK Then
                rset = Nothing
                t = New GBasic.GBString
                sql = "SELECT CompanyCode, Logo FROM Config"
                flagOK = srcgInvoicing.ExecuteQueryWithResultNoNbr(sql, rset)
                If flagOK Then
                    While (rset.EOF = False)
                        If IsDBNull(rset.rdoColumns("Logo").Value) = False Then
                            bytes = DirectCast(rset.rdoColumns("Logo").Value, Byte())
                            Call t.SQLToVB(rset.rdoColumns("CompanyCode").Value)
                            where = " WHERE CompanyCode " & t.VBtoSQLEgal
                            flagOK = dstgInvoicing.UpdateBlob("Config", "Logo", where, bytes)
                        End If
                        rset.MoveNext()
                    End While
                End If
            End If

            dstgInvoicing.Dispose()
            srcgInvoicing.Dispose()
            ' The DSN is removed after both connections are disposed, even if a copy step failed.
            DSNtmp.Delete(False)
        Else
            srcgInvoicing.Dispose()
            flagOK = False
        End If


        Return flagOK
    End Function

    ''' <summary>
    ''' Reads the whole table into a DataTable and inserts its rows into the same-named table in
    ''' Dst. An empty source skips the insert. The result reflects only the read, because the result
    ''' of InsertDataTable is not checked.
    ''' </summary>
    Private Function CopyTable(ByVal TableName As String, ByVal Src As GMDB, ByVal Dst As GMDB) As Boolean
        Dim flagOK As Boolean
        Dim sql As String
        Dim table As New DataTable
        Dim rowCount As Integer

        sql = $"SELECT * FROM {TableName}"
        flagOK = Src.ExecuteQueryWithResultNoNbr(sql, table)

        If flagOK Then
            rowCount = table.Rows.Count

            If rowCount > 0 Then
                Dst.InsertDataTable(table, TableName)
            End If
        End If

        Return flagOK
    End Function

End Class
