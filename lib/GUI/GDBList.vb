''' <summary>
''' Fills a list from a database: the rows of a query run on the database that a DSN names, each
''' shown by its column DisplayField, its value (SelectedValue) being its column ValueField. A
''' query that cannot run leaves the list empty.
''' </summary>
Public Class GDBList
    Public Sub New(ByVal List As ListControl, ByVal DSN As String, ByVal SQL As String, ByVal DisplayField As String, ByVal ValueField As String)
        Dim rows As DataTable = Nothing
        Using db As New GBasic.GMDB()
            If Not db.Init(DSN) OrElse Not db.ExecuteQueryWithResultNoNbr(SQL, rows) Then
                rows = New DataTable()
                rows.Columns.Add(DisplayField)
                If Not rows.Columns.Contains(ValueField) Then rows.Columns.Add(ValueField)
            End If
        End Using
        List.DataSource = Nothing
        List.DisplayMember = DisplayField
        List.ValueMember = ValueField
        List.DataSource = rows
    End Sub
End Class
