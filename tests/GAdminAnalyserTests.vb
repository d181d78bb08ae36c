Imports GBasic
Imports GAdmin
Imports C1.Win.C1TrueDBGrid

''' <summary>
''' The analysers of the admin component (GADM.ShowCSAnalyserList, GADM.ShowAccountAnalyser and the
''' operation detail they open), on shifts of the day 2026-01-15 made from examples/GAdmin-shift.sql
''' and their accounting from examples/GAdmin-account.sql.
''' </summary>
Partial Public Class GAdminTests
    ''' <summary>A shift file of the day, from the example shift; Sql then changes it.</summary>
    Private Sub Shift(ByVal name As String, Optional ByVal sql As String = "")
        ' Every shift file of a test goes into the folder of one day, DB/1/20260115, as a copy of
        ' the empty GSaleCashState.MDB; the example shift SQL fills it, and the extra statements
        ' in sql then run after it on the same file, so they can overwrite its values.
        Dim day As String = m_Root.Combine("DB", "1", "20260115")
        Directory.CreateDirectory(day)
        File.Copy(m_Root.Combine("DB", "GSaleCashState.MDB"), Path.Combine(day, name & ".MDB"))
        m_Root.Execute("DB/1/20260115/" & name & ".MDB", ExampleSql("GAdmin-shift.sql") & sql)
    End Sub

    ''' <summary>
    ''' The example SQL files are read from the folder the tests run from, so they must be copied
    ''' next to the test assembly.
    ''' </summary>
    Private Shared Function ExampleSql(ByVal name As String) As String
        Return File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name))
    End Function

    ''' <summary>The component started with the accounting opened, as the host does before the analysers.</summary>
    Private Sub StartAnalysers(Optional ByVal admin As Boolean = False)
        ' The admin flag is set in GData.MDB before Start, so the component reads it when it
        ' starts.
        If admin Then m_Root.Execute("DB/GData.MDB", "UPDATE Cashier SET IsAdmin = 1 WHERE Code = 'AA'")
        Assert.True(Start())
        ' The analysers run as cashier AA: FindCashier must find AA and fill GADM.Cashier before
        ' InitGA opens the accounting.
        Assert.True(New GData.GDGlobal().GD.FindCashier(m_Company, New GBString("AA"), GADM.Cashier))
        Assert.True(GADM.InitGA(m_Company))
    End Sub

    ''' <summary>The rows of a grid, the given columns of each joined by " | ".</summary>
    Private Shared Function Rows(ByVal grid As C1TrueDBGrid, ByVal ParamArray columns() As Integer) As String()
        ' Each row becomes one string of the chosen column indexes. Convert.ToString gives "" for
        ' an empty cell, so a row with the values X, empty and 5 in three columns reads "X |  |
        ' 5".
        Return Enumerable.Range(0, grid.Rows.Count).Select(Function(r) String.Join(" | ", columns.Select(Function(c) Convert.ToString(grid.Columns(c).CellValue(r))))).ToArray()
    End Function

    ''' <summary>Lets the window work (its loading on activation, its current row) until the condition holds.</summary>
    Private Shared Sub WorkUntil(ByVal condition As Func(Of Boolean))
        ' The deadline is 20 seconds away. Running out of time does not fail the test; the asserts
        ' that follow do.
        Dim time As Date = Date.Now.AddSeconds(20)
        ' The loop pumps messages at least once, then every 50 ms, before it checks the condition.
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop Until condition() OrElse Date.Now > time
        ' One more pass lets the messages queued while the condition became true run before the
        ' caller reads the window.
        Application.DoEvents()
    End Sub

    ''' <summary>The Ref of the detail's current row.</summary>
    Private Shared Function CurrentRef(ByVal detail As frmCSAnalyserDetail) As String
        ' Column 3 holds the operation's Ref, such as "002".
        Return detail.TDBGrid.Columns(3).Text
    End Function

    <Fact>
    Public Sub AnalyserListChecksTheShiftsOfADayAgainstTheirNamesAndTheAccounting()
        ' The day gets four files: a plain shift, an accounted one at position 2, another
        ' cashier's unsent one, and a copy with no shift in it.
        Shift("1-AA-PV-C1-1")
        Shift("1-AA-PV-C1-2", "UPDATE SCashState SET PositionNumber = 2, Status = 21;") ' accounted, but not in the accounting
        Shift("1-BB-PV-C1-3", "UPDATE SCashState SET PositionNumber = 3, Status = 1;") ' another cashier's name, not sent
        ' The copy is named .mdb in lower case, unlike the .MDB of the others, so the listing must
        ' find the files whatever the case of their names.
        File.Copy(m_Root.Combine("DB", "GSaleCashState.MDB"), m_Root.Combine("DB", "1", "20260115", "1-AA-PV-C1-4.mdb")) ' no shift in it
        StartAnalysers()
        Dim shown As String() = Nothing, errors As String = Nothing
        ' The handler receives the window that ShowCSAnalyserList opens and closes it, which ends
        ' the call.
        TestRoot.Answering(Sub() GADM.ShowCSAnalyserList(m_Company),
                           Sub(f)
                               Dim list As frmCSAnalyserList = CType(f, frmCSAnalyserList)
                               list.lstDates.SelectedIndex = 1 ' 2026 01 15, below Current
                               ' The rows are sorted so the assert does not depend on the order in
                               ' which the grid lists the files.
                               shown = Rows(list.TDBGrid, 2, 4, 6, 7, 8).OrderBy(Function(row) row).ToArray()
                               errors = list.ToolStripStatusLabelError.Text
                               list.Close()
                           End Sub)
        Assert.Equal({"1-AA-PV-C1-1 | 5 | 45.00 | Not accounted | ",
                      "1-AA-PV-C1-2 | 21 | 45.00 | Not accounted | Missing from the accounting",
                      "1-AA-PV-C1-4 |  |  |  | The file can't be read",
                      "1-BB-PV-C1-3 | 1 | 45.00 | Not accounted | Wrong cashier (=AA ; BB required)"}, shown)
        ' There are four errors although only three rows show one: the BB shift counts twice, once
        ' for its cashier and once for its status.
        Assert.Equal("Errors found (4)", errors) ' the last one's wrong cashier and status count twice
    End Sub

    <Fact>
    Public Sub AnalyserListDeletesAShiftOnlyWhenItIsNotAccounted()
        ' Status 29 marks the first shift as accounted; the second takes position 2 and the ref
        ' S2.
        Shift("1-AA-PV-C1-1", "UPDATE SCashState SET Status = 29;")
        Shift("1-AA-PV-C1-2", "UPDATE SCashState SET PositionNumber = 2, InternalRef = 'S2';")
        ' The accounting is filled from the example, so the first shift is found in it.
        m_Root.Execute("DB/GAccount.MDB", ExampleSql("GAdmin-account.sql"))
        ' The delete button is tested as an admin.
        StartAnalysers(admin:=True)
        Dim accounted, other As Boolean, shown As String() = Nothing, boxes As New List(Of String)
        TestRoot.Answering(Sub() GADM.ShowCSAnalyserList(m_Company),
                           Sub(f)
                               Dim list As frmCSAnalyserList = CType(f, frmCSAnalyserList)
                               list.lstDates.SelectedIndex = 1
                               ' A row is chosen by finding its file name in column 2, since the
                               ' grid's order is not fixed.
                               list.TDBGrid.Row = Array.IndexOf(Rows(list.TDBGrid, 2), "1-AA-PV-C1-1")
                               accounted = list.cmdDelete.Enabled
                               list.TDBGrid.Row = Array.IndexOf(Rows(list.TDBGrid, 2), "1-AA-PV-C1-2")
                               other = list.cmdDelete.Enabled
                               ' The click opens a message box; the third handler records its text
                               ' and answers Yes, so the file is deleted.
                               list.cmdDelete.PerformClick()
                               shown = Rows(list.TDBGrid, 2, 7)
                               list.Close()
                           End Sub,
                           Sub(box)
                               boxes.Add(GUISaleTests.MessageBoxText(box))
                               GUISaleTests.AnswerYes(box)
                           End Sub)
        ' The accounted shift cannot be deleted, while the other one can.
        Assert.False(accounted)
        Assert.True(other)
        Assert.Equal({"This file has been loaded. Do you want to delete it?"}, boxes)
        ' After the delete, only the accounted shift is left in the grid.
        Assert.Equal({"1-AA-PV-C1-1 | Accounted"}, shown)
        Assert.False(File.Exists(m_Root.Combine("DB", "1", "20260115", "1-AA-PV-C1-2.mdb")))
    End Sub

    <Fact>
    Public Sub DetailShowsTheOperationsOfAShiftAndMovesFromErrorToError()
        ' Operation 2 loses its price group and operation 3 gets the amount 40, so the detail
        ' shows both changes.
        Shift("1-AA-PV-C1-1", "UPDATE SOperation SET PriceGroupCode = '' WHERE InternalRef = 2; UPDATE SOperation SET Amount = 40 WHERE InternalRef = 3;")
        StartAnalysers()
        Dim shown As String() = Nothing, moves As New List(Of String)
        TestRoot.Answering(Sub() GADM.ShowCSAnalyserList(m_Company),
                           Sub(f)
                               Dim list As frmCSAnalyserList = CType(f, frmCSAnalyserList)
                               list.lstDates.SelectedIndex = 1
                               ' cmdAnalyse opens the detail window, which the second handler
                               ' receives.
                               list.cmdAnalyse.PerformClick()
                               list.Close()
                           End Sub,
                           Sub(f)
                               Dim detail As frmCSAnalyserDetail = CType(f, frmCSAnalyserDetail)
                               ' The detail loads when it is activated; the wait lasts until it
                               ' has a current row and the error buttons are on.
                               WorkUntil(Function() detail.cmdNextErr.Enabled AndAlso CurrentRef(detail) <> "")
                               shown = Rows(detail.TDBGrid, 3, 6, 9, 10)
                               ' Three steps forward and one back, starting from the first row,
                               ' 004: next gives 002, then 001, then wraps round to 002, and
                               ' previous goes back to 001.
                               For Each move As Button In {detail.cmdNextErr, detail.cmdNextErr, detail.cmdNextErr, detail.cmdPreviousErr}
                                   move.PerformClick()
                                   moves.Add(CurrentRef(detail))
                               Next
                               detail.Close()
                           End Sub)
        Assert.Equal({"004 |  | 0.00 | ",
                      "003 | CASH | 40.00 | ",
                      "002 | DAY1 | 45.00 | Price group missing; Price group not in the inventory",
                      "001 |  | 0.00 | Unbalanced transaction"}, shown)
        Assert.Equal({"002", "001", "002", "001"}, moves) ' from the first row, on round to the first error and back
    End Sub

    <Fact>
    Public Sub AccountAnalyserListsTheCashStatesOfADayAndAnalysesOneFromTheAccounting()
        Shift("1-AA-PV-C1-1", "UPDATE SCashState SET Status = 29;")
        ' The added cash state S2 at position 2, with status 5, has no shift file, so it counts as
        ' not received.
        m_Root.Execute("DB/GAccount.MDB", ExampleSql("GAdmin-account.sql") &
                       "INSERT INTO CashState VALUES ('1', 'S2', '2026-01-15 00:00:00', 'AA', 'PV', 'C1', 2, 5);") ' no shift file, not received
        StartAnalysers()
        Dim shown As String() = Nothing, detailRows As String() = Nothing, critical As Boolean
        TestRoot.Answering(Sub() GADM.ShowAccountAnalyser(m_Company),
                           Sub(f)
                               Dim analyser As frmAccountAnalyser = CType(f, frmAccountAnalyser)
                               ' Index 0 is the day of the test in this window's list of dates.
                               analyser.lstDates.SelectedIndex = 0
                               shown = Rows(analyser.TDBGridCS, 3, 5, 6)
                               ' StatusBarPanel2 is in the status bar only when a critical error
                               ' was found, here the invalid status of S2.
                               critical = analyser.StatusBar.Panels.Contains(analyser.StatusBarPanel2)
                               ' The wait lets the first row, 1-AA-PV-C1-1, become current, so
                               ' cmdCSAnalyse analyses that shift.
                               WorkUntil(Function() analyser.TDBGridCS.Row = 0)
                               analyser.cmdCSAnalyse.PerformClick()
                               analyser.Close()
                           End Sub,
                           Sub(f)
                               Dim detail As frmCSAnalyserDetail = CType(f, frmCSAnalyserDetail)
                               ' The detail fills its grid after it opens, so the rows are read
                               ' only once there is more than one.
                               WorkUntil(Function() detail.TDBGrid.Rows.Count > 1)
                               detailRows = Rows(detail.TDBGrid, 3, 6, 7, 9)
                               detail.Close()
                           End Sub)
        Assert.Equal({"1-AA-PV-C1-1 | 29 | ", "1-AA-PV-C1-2 | 5 | Invalid status"}, shown) ' its missing file only a warning
        Assert.True(critical)
        ' From the accounting the transactions are made from the operations' codes.
        Assert.Equal({"004 |  | Transaction 2 | ", "003 | CASH |  | 45.00", "002 | DAY1 |  | 45.00", "001 |  | Transaction 1 | "}, detailRows)
    End Sub
End Class
