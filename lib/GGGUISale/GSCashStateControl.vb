Imports GBasic

''' <summary>
''' The control row that the till keeps of each session it stopped (table SCashStateControl of
''' its local database): the figures that the session's file must still hold.
''' </summary>
Public Class GSCashStateControl
    Public CompanyCode As New GBString()
    Public InternalRef As New GBString()
    Public Status As Integer
    Public NumFirstTicket As Integer
    Public NumLastTicket As Integer

    ''' <summary>Reads the control row of a session; False when the till keeps none.</summary>
    Public Shared Function FindSCashStateControlFromInternalRef(ByVal CompanyCode As GBString, ByVal InternalRef As GBString, ByRef Control As GSCashStateControl) As Boolean
        Dim file As String = GDsn.FileOf("GUISale")
        If Not IO.File.Exists(file) Then Return False
        Using db As New SqlEngine.SqlDatabase(file)
            Dim rows As DataTable = db.Query("SELECT Status, NumFirstTicket, NumLastTicket FROM SCashStateControl WHERE CompanyCode = @p0 AND InternalRef = @p1", CompanyCode.Value, InternalRef.Value)
            If rows.Rows.Count <> 1 Then Return False
            Control.CompanyCode.Value = CompanyCode.Value
            Control.InternalRef.Value = InternalRef.Value
            Control.Status = CInt(rows.Rows(0)("Status"))
            Control.NumFirstTicket = CInt(rows.Rows(0)("NumFirstTicket"))
            Control.NumLastTicket = CInt(rows.Rows(0)("NumLastTicket"))
        End Using
        Return True
    End Function

    ''' <summary>True when the session that the sale library read last (GSL.SCashState) holds the row's tickets.</summary>
    Public Function VerifySCashStateFromSCashStateControl() As Boolean
        Dim read As GSale.GSCashState = New GSale.GSLGlobal().GSL.SCashState
        Return read IsNot Nothing AndAlso read.InternalRef.Value = InternalRef.Value AndAlso read.NumFirstTicket = NumFirstTicket AndAlso read.NumLastTicket = NumLastTicket
    End Function
End Class
