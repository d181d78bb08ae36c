''' <summary>
''' The admin host's part: GAdminExample job [arguments] makes GAdminGlobal, runs GADM.Init, sets
''' the cash desk of this station, IsCentral and the cashier (company GADMIN_COMPANY, default 1,
''' cashier GADMIN_CASHIER, default AA) and runs the job.
''' </summary>
Module Program
    Function Main(ByVal args() As String) As Integer
        Dim GADM As GGAdmin = New GAdminGlobal().GADM
        If Not GADM.Init() Then Return Fail(GADM.Error)
        Dim GD As GData.GGData = New GData.GDGlobal().GD
        Dim company As New GBString(If(Environment.GetEnvironmentVariable("GADMIN_COMPANY"), "1"))
        GADM.CashDesk = New GData.GCashDesk()
        GD.FindMyLocalCashDesk(company, GADM.CashDesk)
        GADM.IsCentral = GADM.CashDesk.IsCentral()
        If Not GD.FindCashier(company, New GBString(If(Environment.GetEnvironmentVariable("GADMIN_CASHIER"), "AA")), GADM.Cashier) Then Return Fail(GD.Error)
        Dim a As String() = args.Skip(1).ToArray()
        Dim season As New GSeason()
        Dim ok As Boolean
        Select Case If(args.Length = 0, "init", args(0))
            Case "init"
                Console.WriteLine("Administrator {0}, central {1}", GADM.ADMConfig.Administrator.Value, GADM.IsCentral)
                ok = True
            Case "query" ' query <sql>: pass-through query on the GAdmin database
                Dim rs As GMDBResultSet = Nothing, n As Integer
                ok = GADM.ExecuteQueryWithResult(a(0), rs, n)
                While ok AndAlso Not rs.EOF
                    Console.WriteLine(String.Join(" | ", Enumerable.Range(0, rs.FieldCount).Select(Function(i) CStr(If(TypeOf rs.Fields(i).Value Is DBNull, "", rs.Fields(i).Value)))))
                    rs.MoveNext()
                End While
            Case "exec" ' exec <sql> [rollback]: pass-through statement, in a transaction
                ok = GADM.BeginTransaction() AndAlso GADM.ExecuteQuery(a(0))
                Dim keep As Boolean = ok AndAlso Not a.Contains("rollback")
                GADM.EndTransaction(keep)
            Case "reconnect" ' closes and opens every connection again
                GADM.DisconnectAll()
                GADM.DisconnectDB()
                ok = GADM.ConnectDB()
                GADM.ConnectAll()
            Case "admin" ' admin <name> <password>
                GADM.ADMConfig.Administrator.Value = a(0)
                GADM.ADMConfig.Password.Value = a(1)
                ok = GADM.ADMConfig.Update()
            Case "find" ' find <code> | current | active
                ok = If(a(0) = "current", season.FindCurrent(), If(a(0) = "active", season.FindActive(), season.Find(New GBString(a(0)))))
            Case "create", "createfrom" ' create <code> <label> <start> <end> <path> [nodata] | createfrom <model> <code> ...
                Dim model As New GSeason()
                If args(0) = "createfrom" Then
                    If Not model.Find(New GBString(a(0))) Then Return Fail(GADM.Error)
                    a = a.Skip(1).ToArray()
                End If
                Fill(season, a)
                season.path.Value = a(4)
                season.Status.Value = 1
                ok = If(args(0) = "create", season.Create(Not a.Contains("nodata")), season.CreateFrom(model))
            Case "update" ' update <code> <label> <start> <end> [path]
                ok = season.Find(New GBString(a(0)))
                If ok Then
                    Fill(season, a)
                    If a.Length > 4 Then season.path.Value = a(4)
                    ok = season.Update()
                End If
            Case "close" ' close [cleanall]: closes the current season
                ok = season.FindCurrent() AndAlso season.CloseCurrent(a.Contains("cleanall"))
            Case "setcurrent", "activate", "disconnected" ' <code>
                ok = season.Find(New GBString(a(0))) AndAlso
                    If(args(0) = "setcurrent", season.SetCurrent(), If(args(0) = "activate", season.Activate(), season.IsAllDisconnected()))
            Case "delete" ' delete <code> [data]
                ok = season.Find(New GBString(a(0))) AndAlso season.Delete(a.Contains("data"))
            Case "move" ' move <code> <folder>: the season's data, then its path
                ok = season.Find(New GBString(a(0))) AndAlso season.MoveTo(a(1))
                If ok Then
                    season.path.Value = a(1)
                    ok = season.Update()
                End If
            Case "target" ' target <folder> [move]
                ok = GADM.ChangeTarget(a(0), a.Contains("move"))
            Case "sharedtarget" ' sharedtarget <folder>
                ok = GADM.ChangeGSharedTarget(a(0))
            Case "period" ' the active season's period into the data's Config
                GADM.UpdateActiveSeasonPeriod()
                ok = True
            Case "cslist" ' the shift files of the company: list, analyse, delete, open, save, zip
                ok = GADM.InitGA(company) ' a central desk looks each shift up in the accounting
                If ok Then GADM.ShowCSAnalyserList(company)
            Case "accountlist" ' the cash states of the accounting, and their analysis
                ok = GADM.InitGA(company)
                If ok Then GADM.ShowAccountAnalyser(company)
            Case Else
                Console.Error.WriteLine("unknown job " & args(0))
                Return 2
        End Select
        If Not ok Then Return Fail(GADM.Error)
        If season.Code.Value <> "" Then Console.WriteLine("Season {0} ({1}) {2:yyyy-MM-dd} - {3:yyyy-MM-dd}, status {4}, path {5}, data {6}", season.Code.Value, season.Label.Value, season.StartDate.Value, season.EndDate.Value, season.Status.Value, season.path.Value, season.GetDataPath())
        Console.WriteLine("OK")
        Return 0
    End Function

    Private Sub Fill(ByVal season As GSeason, ByVal a As String())
        season.Code.Value = a(0)
        season.Label.Value = a(1)
        season.StartDate.Value = Date.Parse(a(2), Globalization.CultureInfo.InvariantCulture)
        season.EndDate.Value = Date.Parse(a(3), Globalization.CultureInfo.InvariantCulture)
    End Sub

    Private Function Fail(ByVal [Error] As GError) As Integer
        Console.Error.WriteLine(If([Error] Is Nothing, "failed", [Error].ToString()))
        Return 1
    End Function
End Module
