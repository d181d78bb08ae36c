Imports GBasic
Imports GSale

''' <summary>
''' The lines of a table of a cash session that a report lists (the table SOperation unless told
''' otherwise): those whose OperationType is one of Types and whose fields hold the values of
''' Filters. Make reads how many there are and their total amount; Edit starts the report on the
''' session's database (DSN GCashState), selecting the same lines.
''' </summary>
Friend Class GSessionLines
    Friend Const SessionDsn As String = "GCashState"

    Private ReadOnly m_Layout As String
    Private ReadOnly m_Table As String
    Private ReadOnly m_Types() As EOperation
    ''' <summary>The values a field must hold, besides the operation type.</summary>
    Friend ReadOnly Filters As New List(Of KeyValuePair(Of String, Object()))

    ''' <summary>The number of lines that Make found.</summary>
    Friend Count As Integer
    ''' <summary>The sum of their amounts (column Amount), when the table has one.</summary>
    Friend Total As Double

    Friend Sub New(ByVal Layout As String, ByVal Table As String, ByVal ParamArray Types() As EOperation)
        m_Layout = Layout
        m_Table = Table
        m_Types = Types
    End Sub

    Friend Sub AddFilter(ByVal Field As String, ByVal ParamArray Values() As Object)
        Filters.Add(New KeyValuePair(Of String, Object())(Field, Values))
    End Sub

    ''' <summary>The conditions, as SQL on the values Values gets.</summary>
    Private Function Where(ByVal Values As List(Of Object)) As String
        Dim conditions As New List(Of String)
        Dim add = Function(Field As String, Items As IEnumerable(Of Object)) As String
                      Dim names As New List(Of String)
                      For Each item As Object In Items
                          names.Add("@p" & Values.Count)
                          Values.Add(item)
                      Next
                      Return Field & " IN (" & If(names.Count = 0, "NULL", String.Join(", ", names)) & ")"
                  End Function
        If m_Types.Length > 0 Then conditions.Add(add("OperationType", m_Types.Select(Function(t) CObj(CInt(t)))))
        For Each filter As KeyValuePair(Of String, Object()) In Filters
            conditions.Add(add(filter.Key, filter.Value))
        Next
        Return If(conditions.Count = 0, "", " WHERE " & String.Join(" AND ", conditions))
    End Function

    ''' <summary>The conditions, as the selection formula of the report.</summary>
    Private Function Selection() As String
        Dim conditions As New List(Of String)
        Dim literal = Function(Value As Object) If(TypeOf Value Is String, """" & CStr(Value).Replace("""", "") & """", Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture))
        If m_Types.Length > 0 Then conditions.Add("{" & m_Table & ".OperationType} in [" & String.Join(", ", m_Types.Select(Function(t) CInt(t))) & "]")
        For Each filter As KeyValuePair(Of String, Object()) In Filters
            conditions.Add("{" & m_Table & "." & filter.Key & "} in [" & String.Join(", ", filter.Value.Select(literal)) & "]")
        Next
        Return String.Join(" and ", conditions)
    End Function

    ''' <summary>Runs a query on the session's database; Nothing, with GR.Error set, when it fails.</summary>
    Friend Shared Function Query(ByVal [Class] As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        Dim rows As DataTable = Nothing
        Using db As New GMDB()
            If db.Init(SessionDsn) AndAlso db.ExecuteQueryWithResultNoNbr(Sql, rows, Values) Then Return rows
        End Using
        GGReport.GR.Error.InitWithString("Cannot read the cash session", EErrorLevel.EError, [Class], "Make", Sql, "", 0, "")
        Return Nothing
    End Function

    ''' <summary>Reads how many lines there are and their total; True when there is none.</summary>
    Friend Function Make(ByVal [Class] As String) As Boolean
        Dim values As New List(Of Object)
        Dim sum As String = If(m_Table = "SOperation", "SUM(Amount)", "0")
        Dim rows As DataTable = Query([Class], "SELECT COUNT(*) AS Lines, " & sum & " AS Total FROM " & m_Table & Where(values), values.ToArray())
        Count = 0
        Total = 0
        If rows IsNot Nothing AndAlso rows.Rows.Count > 0 Then
            Count = CInt(If(GBConvert.FieldValue(rows.Rows(0)("Lines")), 0))
            Total = CDbl(If(GBConvert.FieldValue(rows.Rows(0)("Total")), 0))
        End If
        Return Count = 0
    End Function

    ''' <summary>
    ''' Starts the report under the header (GR.RSHeader): its layout, title, destination and
    ''' connection, and the selection of the lines. Index gets the number of the last formula of
    ''' the header; the report's own formulas follow it.
    ''' </summary>
    Friend Function StartReport(ByVal Destination As GUI.GReportViewer.DestinationEnum, ByVal Title As String, ByRef Index As Integer) As GUI.GReportDoc
        Dim gb As GGBasic = GGReport.GB
        Dim report As GUI.GReportDoc = Nothing
        Index = GGReport.GR.RSHeader.Edit(report)
        With report
            .Destination = Destination
            .WindowState = Windows.Forms.FormWindowState.Maximized
            .ReportFileName = gb.ConcatDirectoryFile(gb.G7Path, "DesignReport\" & m_Layout & ".rpt")
            .ReportTitle = Title
            .WindowTitle = Title
            .Connect = "DSN=" & SessionDsn & ";UID=" & gb.UserName & ";PWD=" & gb.Password & ";"
            .SelectionFormula = Selection()
        End With
        Return report
    End Function

    ''' <summary>A formula of the report: Name='Text'.</summary>
    Friend Shared Function Formula(ByVal Name As String, ByVal Text As String) As String
        Return Name & "='" & GGReport.GB.VBtoCR(Text) & "'"
    End Function

    ''' <summary>An amount in the main currency, as the reports show it.</summary>
    Friend Shared Function Amount(ByVal Value As Double) As String
        Return New GData.GDGlobal().GD.MainCurrency.FormatCurr(Value)
    End Function
End Class
