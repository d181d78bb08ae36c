' Gates report control on the current company. AllowReportControl is True only when that company
' is found and allows "SControlData", and ShowReportControl opens the named report only in that
' case.
Option Strict Off
Option Explicit On

Imports GWGSDControl
Imports GData
Friend Class GSMReportControl
	
    Public Function AllowReportControl() As Boolean
        Dim Result As Boolean
        Dim MyCompany As New GCompany

        Result = GDataGDGlobal_definst.GD.FindCompany(GGlobal.UI.CompanyCode, MyCompany)

        If Result = True Then
            Result = MyCompany.Allow("SControlData")
        End If

        AllowReportControl = Result
    End Function
    Public Sub ShowReportControl(ByRef Name As GWGSDControl.GDeclaration.EReportControlName)
        If AllowReportControl() = True Then
            GWGSDControlGWGSDCGlobal_definst.GWGSDC.ShowReport(GGlobal.UI.CompanyCode, Name)
        End If
    End Sub
End Class
