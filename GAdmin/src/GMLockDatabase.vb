' Releases locks held by the accounting and sale data layers. UnLockAccount hands the work to the
' accounting global's UnLockAll. UnLockCashState reads the cash states of one company and date
' with a find-first/find-next cursor. For each state that is neither canceled nor printed, it
' calls the sale layer's UnLockAll and then disconnects the cash state.
Option Explicit On

Imports GBasic
Imports GBasic.GDeclaration
Imports GData
Imports GBasicCS

Public Class GMLockDatabase
    Public Function UnLockAccount() As Boolean
        UnLockAccount = GAccountGAGlobal_definst.GA.UnLockAll
    End Function

    Public Function UnLockCashState(ByRef CompanyCode As GBString, ByRef d As GBDate) As Boolean
        Dim RetValue As Boolean
        Dim CO As GSale.GSCashState
        Dim FoundOK As Boolean
        Dim WhereClause As String = ""

        RetValue = True
        LogFile.Log(TraceLevel.Info, String.Format("UnLockCashState({0})", d.DateFormatString))
        CO = New GSale.GSCashState
        FoundOK = GSaleGSLGlobal_definst.GSL.FindFirstSCashStateWithDate(CompanyCode, d, True, WhereClause, CO)
        If FoundOK Then
            Do While FoundOK
                ' A state is skipped when either the Canceled or the Printed flag bit is set in
                ' Status, so a state marked both printed and canceled is skipped as well.
                If (CO.Status And GDeclaration.EStatus.Canceled) <> GDeclaration.EStatus.Canceled _
                    And (CO.Status And GDeclaration.EStatus.Printed) <> GDeclaration.EStatus.Printed Then
                    RetValue = GSaleGSLGlobal_definst.GSL.UnLockAll
                    LogFile.LogStatus(TraceLevel.Verbose, String.Format("UnLock {0}", CO.InternalRef), RetValue)
                    GSaleGSLGlobal_definst.GSL.DisconnectSCashState()
                End If
                CO = New GSale.GSCashState
                FoundOK = GSaleGSLGlobal_definst.GSL.FindNextSCashStateWithDate(CompanyCode, d, True, WhereClause, CO)
                ' The next record is fetched before the failure check, so a failed unlock ends the
                ' loop one fetch later. The result is that of the last unlock attempted, or True
                ' if no state needed one.
                If Not RetValue Then
                    Exit Do
                End If
            Loop
        End If
        UnLockCashState = RetValue
    End Function
End Class
