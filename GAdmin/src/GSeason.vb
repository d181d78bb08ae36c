' Holds one season's fields and runs its life-cycle steps: create, copy from a model season, find,
' update, make current, close, delete, move and check DB locks. Most steps call MSeason with the
' season's database record and MFileSeason with its files, and the second call runs only when the
' first succeeds. Create, CreateFrom, CloseCurrent and Delete wrap both calls in
' MDB.BeginTransaction and MDB.EndTransaction, and pass the final flag to EndTransaction. Update
' and SetCurrent run without a transaction. GetDataPath picks the season's folder, and
' IsAllDisconnected uses that folder to look for leftover .ldb lock files.
Imports GBasic
Imports System.IO

Public Class GSeason
    Private mvarCode As New GBString
    Private mvarLabel As New GBString
    Private mvarStartDate As New GBDate
    Private mvarEndDate As New GBDate
    Private mvarPath As New GBString
    Private mvarStatus As New GBInteger

    ''' <summary>
    ''' Path.Combine adds a separator only when needed, so a path of "D:\Data" and a Code of "W1"
    ''' give "D:\Data\W1".
    ''' </summary>
    ReadOnly Property FullPath As String
        Get
            Return System.IO.Path.Combine(path.Value, Code.Value)
        End Get
    End Property

    ''' <summary>
    ''' Each setter copies value.Value into the field's existing object and keeps that object, so a
    ''' reference a caller already took from the getter still sees the change. The caller's object
    ''' is never stored here.
    ''' </summary>
    Public Property Code() As GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal value As GBString)
            mvarCode.Value = value.Value
        End Set
    End Property

    Public Property Label() As GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal value As GBString)
            mvarLabel.Value = value.Value
        End Set
    End Property

    Public Property StartDate() As GBDate
        Get
            StartDate = mvarStartDate
        End Get
        Set(ByVal value As GBDate)
            mvarStartDate.Value = value.Value
        End Set
    End Property

    Public Property EndDate() As GBDate
        Get
            EndDate = mvarEndDate
        End Get
        Set(ByVal value As GBDate)
            mvarEndDate.Value = value.Value
        End Set
    End Property

    Public Property path As GBString
        Get
            path = mvarPath
        End Get
        Set(ByVal value As GBString)
            mvarPath.Value = value.Value
        End Set
    End Property

    Public Property Status() As GBInteger
        Get
            Status = mvarStatus
        End Get
        Set(ByVal value As GBInteger)
            mvarStatus.Value = value.Value
        End Set
    End Property

    'Return false if there are a problem with file system. Be careful test the return value && with the other returned value with db.
    Function CloseCurrent(ByVal cleanAllCS As Boolean) As Boolean
        Dim ret As Boolean = True, ok As Boolean

        MDB.BeginTransaction()

        ok = MSeason.CloseCurrent(mvarCode, False)
        If (ok) Then ok = MFileSeason.CloseCurrent(Me, cleanAllCS)
        If ok Then Status.Value = 3

        MDB.EndTransaction(ok)

        CloseCurrent = ok
    End Function

    Function Create(ByRef CreateData As Boolean) As Boolean
        Dim ret As Boolean

        MDB.BeginTransaction()
        ' MFileSeason.Create runs only when the record was added and CreateData is True.
        ' CreateData is passed ByRef but is never changed here.
        ret = MSeason.AddNewSeason(Me, False)
        If ret And CreateData = True Then
            ret = MFileSeason.Create(Me)
        End If
        MDB.EndTransaction(ret)
        Create = ret
    End Function

    Function CreateFrom(ByRef SModel As GSeason) As Boolean
        Dim ret As Boolean

        MDB.BeginTransaction()
        ret = MSeason.AddNewSeason(Me, False)
        ' MFileSeason.CreateFrom builds this season's files from SModel, and only after the record
        ' insert succeeds.
        If ret Then ret = MFileSeason.CreateFrom(Me, SModel)
        MDB.EndTransaction(ret)
        CreateFrom = ret
    End Function

    Function Update() As Boolean
        Dim ret As Boolean = True

        ' The INI file is written only for the active season when the cash desk type code is 1. If
        ' that write fails, the database update is skipped and False is returned.
        If Me.isActive And GGlobal.GADMI.CashDesk.TypeCodeIs(1) Then ret = MFileSeason.UpdateGSeasonINI(Me, True)
        If ret Then ret = MSeason.UpdateSeason(Me, True)
        Update = ret
    End Function

    Function FindActive() As Boolean
        ' Outside central mode the current season is loaded instead. In central mode a blank or
        ' whitespace-only active code records an error and returns False without searching.
        If Not GADMI.IsCentral Then
            FindActive = Me.FindCurrent()
        Else
            Dim sCode As String = GBasicGBGlobal_definst.GB.ActiveSeasonCode
            If String.IsNullOrWhiteSpace(sCode) Then
                GBasicGBGlobal_definst.GB.Error.InitWithString("Le code de la saison est manquant (vérifier GSeason.ini)", CType(1, GBasic.GDeclaration.EErrorLevel), "GSeason", "FindActive", "", "", 0, "")
                Return False
            Else
                Return Me.Find(New GBString(sCode))
            End If
        End If
    End Function

    Function Find(ByVal Code As GBString) As Boolean
        Find = MSeason.FindSeason(Code, Me)
    End Function

    Function FindCurrent() As Boolean
        FindCurrent = MSeason.FindCurrent(Me)
    End Function

    Function Activate() As Boolean
        Activate = MFileSeason.Activate(Me)
    End Function

    Function isActive() As Boolean
        If GADMI.IsCentral Then
            ' The code comparison ignores case, so "w1" matches "W1". Outside central mode every
            ' season counts as active.
            isActive = mvarCode.Value.Equals(GBasicGBGlobal_definst.GB.ActiveSeasonCode, StringComparison.OrdinalIgnoreCase)
        Else
            isActive = True
        End If
    End Function

    Function isCurrent() As Boolean
        isCurrent = mvarStatus.Value = 2
    End Function

    Function SetCurrent() As Boolean
        Dim ret As Boolean = True

        ' The file step runs before the database step, and Status is set to 2, the value isCurrent
        ' tests, only when both steps succeed.
        ret = MFileSeason.SetCurrent(Me)
        If ret Then ret = MSeason.SetCurrent(Me)

        If ret Then Status.Value = 2
        SetCurrent = ret
    End Function

    Function Delete(ByRef DeleteData As Boolean)
        Dim ret As Boolean

        MDB.BeginTransaction()
        ' Files are removed only after the record delete succeeds and DeleteData is True.
        ret = MSeason.DeleteSeason(mvarCode, False)
        If ret And DeleteData Then ret = MFileSeason.Delete(Me)
        MDB.EndTransaction(ret)
        Delete = ret
    End Function

    Function MoveTo(ByRef dest As String) As Boolean
        ' dest is joined with a literal backslash, so "E:\Arch" gives "E:\Arch\W1" for code "W1".
        MoveTo = MFileSeason.MoveSeason(Me, dest & "\" & mvarCode.Value, GDeclaration.MoveSeasonMode.MoveActive)
    End Function

    Function GetDataPath() As String
        ' The active check comes first, so an active season whose Status is 2 still returns GPath.
        ' Outside central mode GPath is always returned.
        If isActive() Then
            GetDataPath = GBasicGBGlobal_definst.GB.GPath
        ElseIf Status.Value = 2 Then
            GetDataPath = GBasicGBGlobal_definst.GB.GCurrentPath
        Else
            GetDataPath = path.Value & "\" & Code.Value
        End If
    End Function

    Function IsAllDisconnected() As Boolean
        IsAllDisconnected = IsAllDisconnected(GetDataPath)
    End Function

    Shared Function IsActiveSeasonAllDisconnected() As Boolean
        IsActiveSeasonAllDisconnected = IsAllDisconnected(GBasicGBGlobal_definst.GB.GPath)
    End Function

    ''' <summary>
    ''' Every .ldb file under the DB subfolder is deleted, at any depth, and each failure is
    ''' ignored. A lock file that can't be deleted still shows up in the second search, and so makes
    ''' the result False.
    ''' </summary>
    Private Shared Function IsAllDisconnected(ByVal dataPath As String) As Boolean
        dataPath = System.IO.Path.Combine(dataPath, "DB")
        For Each ldb As String In GetAll_ldb(dataPath)
            Try
                IO.File.Delete(ldb)
            Catch ex As Exception

            End Try
        Next
        IsAllDisconnected = GetAll_ldb(dataPath).Length = 0
    End Function

    Private Shared Function GetAll_ldb(ByVal path As String) As String()
        Return Directory.GetFiles(path, "*.ldb", SearchOption.AllDirectories)
    End Function

End Class
