Imports GBasic

''' <summary>
''' The cash sessions: their files, their creation, opening, stop and move, the lock of the
''' adjustment and the initial copy that an adjustment can go back to.
''' </summary>
Partial Public Class GGSale
    Private m_DateFiles As Queue(Of String)

    ''' <summary>The folder of the sessions of a company stopped on a day.</summary>
    Friend Function DayFolder(ByVal CompanyCode As String, ByVal AccountingDate As Date) As String
        Return GB.ConcatDirectoryFile(GB.GPath, "DB\" & CompanyCode & "\" & GBDate.FormatDateRevDB(AccountingDate))
    End Function

    ''' <summary>The folder of the copies of the stopped sessions as they were before any adjustment.</summary>
    Private Function InitFileName(ByVal FileName As String) As String
        Dim folder As String = ""
        Dim name As String = ""
        GB.AnalyzePath(FileName, folder, name)
        Return GB.ConcatDirectoryFile(GB.ConcatDirectoryFile(folder, "Init"), name)
    End Function

    ''' <summary>
    ''' Reads the codes out of a session file name, company-user-model-desk-position.ext; the
    ''' position is 0 when the name has none.
    ''' </summary>
    Public Sub UnCodeFileName(ByVal FileName As String, ByRef CompanyCode As GBString, ByRef UserCode As GBString, ByRef CashDeskModelCode As GBString, ByRef CashDeskCode As GBString, ByRef PositionNumber As Short)
        Dim folder As String = ""
        Dim name As String = ""
        GB.AnalyzePath(FileName, folder, name)
        If name.Contains(".") Then name = name.Substring(0, name.LastIndexOf("."))
        Dim parts() As String = name.Split("-"c)
        CompanyCode.Value = If(parts.Length > 0, parts(0), "")
        UserCode.Value = If(parts.Length > 1, parts(1), "")
        CashDeskModelCode.Value = If(parts.Length > 2, parts(2), "")
        CashDeskCode.Value = If(parts.Length > 3, parts(3), "")
        PositionNumber = If(parts.Length > 4, CShort(Val(parts(4))), 0S)
    End Sub

    ''' <summary>The next free position of the cash desk of a company on a day.</summary>
    Private Function NextPositionNumber(ByVal CompanyCode As String, ByVal CashDeskCode As String, ByVal AccountingDate As Date) As Short
        Dim folder As String = DayFolder(CompanyCode, AccountingDate)
        Dim last As Short = 0
        If Directory.Exists(folder) Then
            For Each fileName As String In SqlEngine.GetFiles(folder, CompanyCode & "-*.mdb")
                Dim company, user, model, desk As New GBString()
                Dim position As Short
                UnCodeFileName(fileName, company, user, model, desk, position)
                If desk.Value = CashDeskCode AndAlso position > last Then last = position
            Next
        End If
        Return CShort(last + 1)
    End Function

    ''' <summary>Makes a session database from the model and opens it as the session in use.</summary>
    Private Function CreateSessionFile(ByVal NewState As GSCashState) As Boolean
        Dim fileName As String = NewState.GetFileName()
        If File.Exists(fileName) Then Return Fail("GGSale", "CreateSessionFile", "The cash session database already exists", fileName)
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(fileName))
            File.Copy(GB.ConcatDirectoryFile(GB.GPath, "DB\" & ModelDsn & ".MDB"), fileName)
        Catch ex As Exception
            Return Fail("GGSale", "CreateSessionFile", ex.Message, fileName)
        End Try
        If Not ConnectSession(fileName) Then Return False
        SetSCashState(NewState)
        If NewState.AddNew(True) Then Return True
        CloseSession()
        File.Delete(fileName)
        Return False
    End Function

    ''' <summary>Opens a session file and reads its session into SCashState.</summary>
    Private Function OpenSessionFile(ByVal FileName As String, ByVal State As GSCashState) As Boolean
        If Not File.Exists(FileName) Then Return Fail("GGSale", "OpenSessionFile", "Cash session not found", FileName)
        If Not ConnectSession(FileName) Then Return False
        If Not State.Read() Then
            CloseSession()
            Return False
        End If
        State.FileName = FileName
        SetSCashState(State)
        Return True
    End Function

    Private Function NewState(ByVal CompanyCode As GBString, ByVal UserCode As GBString, ByVal CashDeskModelCode As GBString, ByVal CashDeskCode As GBString) As GSCashState
        Dim state As New GSCashState()
        state.CompanyCode.Value = CompanyCode.Value
        state.UserCode.Value = UserCode.Value
        state.CashDeskModelCode.Value = CashDeskModelCode.Value
        state.CashDeskCode.Value = CashDeskCode.Value
        Return state
    End Function

    ''' <summary>True when the cashier has an open session on this model and desk.</summary>
    Public Function IsExistCurrentSCashState(ByVal CompanyCode As GBString, ByVal UserCode As GBString, ByVal CashDeskModelCode As GBString, ByVal CashDeskCode As GBString) As Boolean
        Return File.Exists(NewState(CompanyCode, UserCode, CashDeskModelCode, CashDeskCode).GetFileName())
    End Function

    ''' <summary>Opens the open session of the cashier on this model and desk.</summary>
    Public Function GetCurrentSCashState(ByVal CompanyCode As GBString, ByVal UserCode As GBString, ByVal CashDeskModelCode As GBString, ByVal CashDeskCode As GBString) As Boolean
        Dim state As GSCashState = NewState(CompanyCode, UserCode, CashDeskModelCode, CashDeskCode)
        Return OpenSessionFile(state.GetFileName(), state)
    End Function

    ''' <summary>Opens a new session for the cashier on this model and desk, dated today.</summary>
    Public Function CreateCurrentSCashState(ByVal CompanyCode As GBString, ByVal UserCode As GBString, ByVal CashDeskModelCode As GBString, ByVal CashDeskCode As GBString) As Boolean
        Dim state As GSCashState = NewState(CompanyCode, UserCode, CashDeskModelCode, CashDeskCode)
        state.InternalRef.Value = GB.InternalRef
        state.CreationDate.Value = Now
        state.AccountingDate.Value = Today
        state.Status = ECashStateStatus.ECSOpen
        Return CreateSessionFile(state)
    End Function

    ''' <summary>Creates an empty session already stopped on a day (to be filled in adjustment) and opens it.</summary>
    Public Function CreateStoppedSCashState(ByVal CompanyCode As GBString, ByVal UserCode As GBString, ByVal CashDeskModelCode As GBString, ByVal CashDeskCode As GBString, ByVal AccountingDate As GBDate) As Boolean
        Dim state As GSCashState = NewState(CompanyCode, UserCode, CashDeskModelCode, CashDeskCode)
        state.InternalRef.Value = GB.InternalRef
        state.CreationDate.Value = Now
        state.AccountingDate.Value = AccountingDate.Value.Date
        state.Status = ECashStateStatus.CSSClosed
        state.PositionNumber = NextPositionNumber(CompanyCode.Value, CashDeskCode.Value, AccountingDate.Value)
        Return CreateSessionFile(state)
    End Function

    ''' <summary>Opens a stopped session, named by its day, cashier, model, desk and position.</summary>
    Public Function GetSCashState(ByVal CompanyCode As GBString, ByVal AccountingDate As GBDate, ByVal UserCode As GBString, ByVal CashDeskModelCode As GBString, ByVal CashDeskCode As GBString, ByVal PositionNumber As Integer) As Boolean
        Dim state As GSCashState = NewState(CompanyCode, UserCode, CashDeskModelCode, CashDeskCode)
        state.AccountingDate.Value = AccountingDate.Value.Date
        state.PositionNumber = CShort(PositionNumber)
        state.Status = ECashStateStatus.CSSClosed
        Return OpenSessionFile(state.GetFileName(), state)
    End Function

    ''' <summary>
    ''' Opens a stopped session as it was before any adjustment: its initial copy replaces it. The
    ''' lock this station holds on it is kept.
    ''' </summary>
    Public Function GetInitSCashState(ByVal CompanyCode As GBString, ByVal AccountingDate As GBDate, ByVal UserCode As GBString, ByVal CashDeskModelCode As GBString, ByVal CashDeskCode As GBString, ByVal PositionNumber As Integer) As Boolean
        Dim state As GSCashState = NewState(CompanyCode, UserCode, CashDeskModelCode, CashDeskCode)
        state.AccountingDate.Value = AccountingDate.Value.Date
        state.PositionNumber = CShort(PositionNumber)
        state.Status = ECashStateStatus.CSSClosed
        Dim fileName As String = state.GetFileName()
        Dim initName As String = InitFileName(fileName)
        If Not File.Exists(initName) Then Return GetSCashState(CompanyCode, AccountingDate, UserCode, CashDeskModelCode, CashDeskCode, PositionNumber)
        Dim wasLocked As Boolean = m_Session IsNot Nothing AndAlso m_SCashState.GetFileName() = fileName AndAlso IsLockedHere()
        CloseSession()
        Try
            File.Copy(initName, fileName, True)
        Catch ex As Exception
            Return Fail("GGSale", "GetInitSCashState", ex.Message, fileName)
        End Try
        If Not OpenSessionFile(fileName, state) Then Return False
        If m_Shared IsNot Nothing Then
            ExecuteShared("DELETE FROM SOperation WHERE CompanyCode = @p0 AND SCashState_InternalRef = @p1", state.CompanyCode.Value, state.InternalRef.Value)
            ExecuteShared("DELETE FROM SSaleMoreInfo WHERE SCashState_InternalRef = @p0", state.InternalRef.Value)
            CopyToShared(state)
        End If
        Return Not wasLocked OrElse LockDatabase()
    End Function

    ''' <summary>Copies the operations and extra information of the open session into the shared database.</summary>
    Private Sub CopyToShared(ByVal State As GSCashState)
        Dim operations As DataTable = Query("GGSale", "CopyToShared", "SELECT * FROM SOperation")
        If operations IsNot Nothing Then
            Dim operation As New GSOperation()
            For Each row As DataRow In operations.Rows
                operation.Read(row)
                operation.InsertShared()
            Next
        End If
        Dim infos As DataTable = Query("GGSale", "CopyToShared", "SELECT * FROM SSaleMoreInfo")
        If infos IsNot Nothing Then
            Dim info As New GSSaleMoreInfo()
            For Each row As DataRow In infos.Rows
                info.Read(row)
                info.InsertShared()
            Next
        End If
    End Sub

    ''' <summary>Opens any session file (the admin tool's analysis).</summary>
    Public Function GetSCashStateFromFile(ByVal FileName As String) As Boolean
        Return OpenSessionFile(FileName, New GSCashState())
    End Function

    ''' <summary>Closes the database of the session in use; SCashState keeps its values.</summary>
    Public Sub DisconnectSCashState()
        CloseSession()
    End Sub

    ''' <summary>
    ''' The stopped sessions of a company on a day, one by one: each is read into SCashState and,
    ''' with Connect, stays open as the session in use until the next one or DisconnectSCashState.
    ''' The files that can't be read are added to ErrorFiles.
    ''' </summary>
    Public Function FindFirstSCashStateWithDate(ByVal CompanyCode As GBString, ByVal AccountingDate As GBDate, ByVal Connect As Boolean, ByRef ErrorFiles As String, ByRef SCashState As GSCashState) As Boolean
        Dim folder As String = DayFolder(CompanyCode.Value, AccountingDate.Value)
        Dim files As New List(Of String)
        If Directory.Exists(folder) Then files.AddRange(SqlEngine.GetFiles(folder, CompanyCode.Value & "-*.mdb"))
        files.Sort(StringComparer.OrdinalIgnoreCase)
        m_DateFiles = New Queue(Of String)(files)
        Return FindNextSCashStateWithDate(CompanyCode, AccountingDate, Connect, ErrorFiles, SCashState)
    End Function

    Public Function FindNextSCashStateWithDate(ByVal CompanyCode As GBString, ByVal AccountingDate As GBDate, ByVal Connect As Boolean, ByRef ErrorFiles As String, ByRef SCashState As GSCashState) As Boolean
        If m_DateFiles Is Nothing Then Return False
        Do While m_DateFiles.Count > 0
            Dim fileName As String = m_DateFiles.Dequeue()
            If SCashState Is Nothing Then SCashState = New GSCashState()
            If OpenSessionFile(fileName, SCashState) Then
                If Not Connect Then CloseSession()
                Return True
            End If
            ErrorFiles &= If(ErrorFiles = "", "", vbCrLf) & fileName
        Loop
        m_DateFiles = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Stops the session in use: it is dated AccountingDate, takes the next position of its desk
    ''' on that day and, with MoveToDayFolder, its database goes to the folder of the day.
    ''' </summary>
    Public Function StopCashDesk(ByVal AccountingDate As GBDate, ByVal MoveToDayFolder As Boolean) As Boolean
        If m_Session Is Nothing Then Return Fail("GGSale", "StopCashDesk", "No cash session is open")
        Dim state As GSCashState = m_SCashState
        Dim oldName As String = state.GetFileName()
        Dim oldStatus As ECashStateStatus = state.Status
        Dim oldDate As Date = state.AccountingDate.Value
        Dim oldPosition As Short = state.PositionNumber
        state.AccountingDate.Value = AccountingDate.Value.Date
        state.Status = state.Status Or ECashStateStatus.CSSClosed
        If MoveToDayFolder Then state.PositionNumber = NextPositionNumber(state.CompanyCode.Value, state.CashDeskCode.Value, state.AccountingDate.Value)
        state.FileName = If(MoveToDayFolder, "", oldName)
        Dim newName As String = state.GetFileName()
        If File.Exists(newName) AndAlso newName <> oldName Then
            state.Status = oldStatus
            state.AccountingDate.Value = oldDate
            state.PositionNumber = oldPosition
            state.FileName = oldName
            Return Fail("GGSale", "StopCashDesk", "The cash session database already exists", newName)
        End If
        If Not state.Update(True) Then
            state.Status = oldStatus
            state.AccountingDate.Value = oldDate
            state.PositionNumber = oldPosition
            state.FileName = oldName
            Return False
        End If
        CloseSession()
        If newName = oldName Then Return True
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(newName))
            File.Move(oldName, newName)
        Catch ex As Exception
            Return Fail("GGSale", "StopCashDesk", ex.Message, newName)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Moves a stopped session to another day: it takes the next position of its desk on that day,
    ''' with its initial copy. The emptied folder of the old day stays for the caller to remove.
    ''' </summary>
    Public Function ChangeAccountingDate(ByVal CompanyCode As GBString, ByVal AccountingDate As GBDate, ByVal UserCode As GBString, ByVal CashDeskModelCode As GBString, ByVal CashDeskCode As GBString, ByVal PositionNumber As Integer, ByVal NewDate As GBDate) As Boolean
        If Not GetSCashState(CompanyCode, AccountingDate, UserCode, CashDeskModelCode, CashDeskCode, PositionNumber) Then Return False
        Dim state As GSCashState = m_SCashState
        If Not IsFreeForHere() Then
            CloseSession()
            Return False
        End If
        Dim oldName As String = state.GetFileName()
        state.AccountingDate.Value = NewDate.Value.Date
        state.PositionNumber = NextPositionNumber(CompanyCode.Value, CashDeskCode.Value, NewDate.Value)
        state.FileName = ""
        Dim newName As String = state.GetFileName()
        Dim ok As Boolean = state.Update(True)
        CloseSession()
        If Not ok Then Return False
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(newName))
            File.Move(oldName, newName)
            If File.Exists(InitFileName(oldName)) Then
                Directory.CreateDirectory(Path.GetDirectoryName(InitFileName(newName)))
                File.Move(InitFileName(oldName), InitFileName(newName))
                If Directory.GetFileSystemEntries(Path.GetDirectoryName(InitFileName(oldName))).Length = 0 Then Directory.Delete(Path.GetDirectoryName(InitFileName(oldName)))
            End If
        Catch ex As Exception
            Return Fail("GGSale", "ChangeAccountingDate", ex.Message, newName)
        End Try
        Return True
    End Function

    ' ---- Lock of the adjustment ----

    Private Shared ReadOnly Property Station As String
        Get
            Return Environment.MachineName
        End Get
    End Property

    Private Function IsLockedHere() As Boolean
        Dim rows As DataTable = Query("GGSale", "IsLockedHere", "SELECT Station FROM SLock WHERE Station = @p0", Station)
        Return rows IsNot Nothing AndAlso rows.Rows.Count > 0
    End Function

    ''' <summary>True when no other station holds the session in use; Error tells which one does.</summary>
    Private Function IsFreeForHere() As Boolean
        Dim rows As DataTable = Query("GGSale", "LockDatabase", "SELECT Station, UserCode, LockDate FROM SLock WHERE Station <> @p0", Station)
        If rows Is Nothing Then Return False
        If rows.Rows.Count = 0 Then Return True
        Return Fail("GGSale", "LockDatabase", "The cash session is in use on " & GBString.ConvertFromSQL(rows.Rows(0)("Station")) & " by " & GBString.ConvertFromSQL(rows.Rows(0)("UserCode")), m_SCashState.GetFileName())
    End Function

    ''' <summary>
    ''' Reserves the session in use for this station's adjustment; False when another station holds
    ''' it. The first time a stopped session is reserved, a copy of it is kept so that the
    ''' adjustment can go back to it (GetInitSCashState).
    ''' </summary>
    Public Function LockDatabase() As Boolean
        If m_Session Is Nothing Then Return Fail("GGSale", "LockDatabase", "No cash session is open")
        If Not IsFreeForHere() Then Return False
        Dim state As GSCashState = m_SCashState
        Dim fileName As String = state.GetFileName()
        If (state.Status And ECashStateStatus.CSSClosed) = ECashStateStatus.CSSClosed AndAlso Not File.Exists(InitFileName(fileName)) Then
            Try
                Directory.CreateDirectory(Path.GetDirectoryName(InitFileName(fileName)))
                File.Copy(fileName, InitFileName(fileName))
            Catch ex As Exception
                Return Fail("GGSale", "LockDatabase", ex.Message, fileName)
            End Try
        End If
        If IsLockedHere() Then Return True
        Return Execute("GGSale", "LockDatabase", "INSERT INTO SLock (Station, UserCode, LockDate) VALUES (@p0, @p1, @p2)", Station, Environment.UserName, Now)
    End Function

    ''' <summary>Frees the session in use from this station's reservation.</summary>
    Public Function UnLockDatabase() As Boolean
        If m_Session Is Nothing Then Return True
        Return Execute("GGSale", "UnLockDatabase", "DELETE FROM SLock WHERE Station = @p0", Station)
    End Function

    ''' <summary>Frees the session in use from every reservation (stations that stopped without freeing it).</summary>
    Public Function UnLockAll() As Boolean
        Return Execute("GGSale", "UnLockAll", "DELETE FROM SLock")
    End Function
End Class
