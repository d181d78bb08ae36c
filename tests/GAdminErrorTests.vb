Imports GBasic
Imports GAdmin

''' <summary>
''' A job of the admin component that fails says why in its error (GADM.Error, the basic engine's),
''' and the shift list's day tab can be refreshed.
''' </summary>
Partial Public Class GAdminTests
    <Fact>
    Public Sub FailedJobsSayWhyInTheError()
        Assert.True(Start())
        Dim rows As GMDBResultSet = Nothing, count As Integer
        Assert.False(GADM.ExecuteQueryWithResult("SELECT Nope FROM Config", rows, count))
        Assert.Contains("no such column: Nope", GADM.Error.message.Message)
        Assert.False(GADM.ExecuteQuery("UPDATE Nothing SET Nope = 1"))
        Assert.Equal("UPDATE Nothing SET Nope = 1", GADM.Error.Info)
        Assert.False(GADM.ChangeTarget(m_Root.Combine("Nowhere"), False))
        Assert.Equal("Folder not found", GADM.Error.message.Message)
    End Sub

    <Fact>
    Public Sub TheRefreshOfTheDayTabLiesInsideTheWindow()
        Shift("1-AA-PV-C1-1")
        StartAnalysers()
        Dim right, width As Integer
        TestRoot.Answering(Sub() GADM.ShowCSAnalyserList(m_Company),
                           Sub(f)
                               Dim list As frmCSAnalyserList = CType(f, frmCSAnalyserList)
                               right = list.cmdRefresh.Right
                               width = list._SSTab_TabPage0.ClientSize.Width
                               list.Close()
                           End Sub)
        Assert.InRange(right, 1, width)
    End Sub
End Class
