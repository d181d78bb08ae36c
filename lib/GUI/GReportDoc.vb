Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' A report, set up the way the code sets up one of the report engine: its layout file
''' (ReportFileName), its title, and for the main report and for each subreport that
''' SubreportToChange chooses, its connection (Connect, "DSN=...;UID=...;PWD=..."), its formulas
''' ("Name='text'") and its selection formula; the parameters ("Name;value;TRUE") belong to the
''' whole report. Setting Action to 1 makes the report.
''' The report engine does not run here. The report is written out as text, in
''' GLocalPath\REPORT\&lt;layout name&gt;_&lt;date&gt;_&lt;time&gt;.txt, then shown in a GReportViewer
''' window (Destination Screen) or printed (Destination Printer). The text holds the title, then
''' for the main report and each subreport the text of each formula and the rows that it reads:
''' those of the query that the layout gives in its plain text form, or else those of the table
''' that the selection formula names, and of them only the rows that the selection formula keeps.
''' A layout in plain text form is an INI file: section [Report] for the main report and one
''' section per subreport, each with the key Query, a query in which {?Name} stands for a
''' parameter.
''' </summary>
Public Class GReportDoc
    ''' <summary>The main report ("") or a subreport.</summary>
    Private Class GReportPart
        Public Connect As String = ""
        Public SelectionFormula As String = ""
        Public ReadOnly Formulas As New SortedDictionary(Of Integer, String)
    End Class

    Private ReadOnly m_Parts As New Dictionary(Of String, GReportPart)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly m_PartNames As New List(Of String)
    Private ReadOnly m_Parameters As New SortedDictionary(Of Integer, String)
    Private m_Subreport As String = ""

    Public Property Destination As GReportViewer.DestinationEnum
    ''' <summary>How the report's window opens.</summary>
    Public Property WindowState As FormWindowState
    Public Property ReportFileName As String = ""
    Public Property ReportTitle As String = ""
    Public Property WindowTitle As String = ""
    ''' <summary>The printer; "" for the default one.</summary>
    Public Property PrinterName As String = ""
    Public Property CopiesToPrinter As Short = 1

    ''' <summary>The subreport that Connect, the formulas and the selection formula apply to; "" for the main report.</summary>
    Public WriteOnly Property SubreportToChange() As String
        Set(ByVal value As String)
            m_Subreport = If(value, "")
        End Set
    End Property

    Public WriteOnly Property Connect() As String
        Set(ByVal value As String)
            Part(m_Subreport).Connect = If(value, "")
        End Set
    End Property

    Public WriteOnly Property SelectionFormula() As String
        Set(ByVal value As String)
            Part(m_Subreport).SelectionFormula = If(value, "")
        End Set
    End Property

    Public WriteOnly Property FFormulas(ByVal Index As Integer) As String
        Set(ByVal value As String)
            Part(m_Subreport).Formulas(Index) = If(value, "")
        End Set
    End Property

    Public WriteOnly Property Formulas(ByVal Index As Integer) As String
        Set(ByVal value As String)
            FFormulas(Index) = value
        End Set
    End Property

    ''' <summary>The format of a section of the layout; the text report has no sections, so it changes nothing.</summary>
    Public WriteOnly Property SectionFormat(ByVal Index As Integer) As String
        Set(ByVal value As String)
        End Set
    End Property

    Public WriteOnly Property ParameterFields(ByVal Index As Integer) As String
        Set(ByVal value As String)
            m_Parameters(Index) = If(value, "")
        End Set
    End Property

    ''' <summary>Setting 1 makes the report and sends it to its destination.</summary>
    Public WriteOnly Property Action As Integer
        Set(ByVal value As Integer)
            If value = 1 Then Make()
        End Set
    End Property

    Private Function Part(ByVal Name As String) As GReportPart
        Dim found As GReportPart = Nothing
        If Not m_Parts.TryGetValue(Name, found) Then
            found = New GReportPart()
            m_Parts(Name) = found
            m_PartNames.Add(Name)
        End If
        Return found
    End Function

    Private Sub Make()
        Dim gb As GBasic.GGBasic = New GBasic.GBGlobal().GB
        If gb.GLocalPath Is Nothing Then gb.Init(False)
        Dim layoutName As String = Regex.Replace(Regex.Replace(ReportFileName, "^.*[\\/]", ""), "\.[^.]*$", "")
        Dim title As String = If(ReportTitle <> "", ReportTitle, layoutName)
        Dim text As New StringBuilder()
        text.AppendLine(title).AppendLine(New String("="c, title.Length))
        Part("")
        For Each name As String In m_PartNames.OrderBy(Function(n) If(n = "", 0, 1))
            If name <> "" Then text.AppendLine().AppendLine("[" & name & "]")
            WritePart(text, name, m_Parts(name))
        Next

        Dim folder As String = gb.ConcatDirectoryFile(gb.GLocalPath, "REPORT")
        Directory.CreateDirectory(folder)
        File.WriteAllText(gb.ConcatDirectoryFile(folder, layoutName & "_" & DateTime.Now.ToString("yyyyMMdd_HHmmss") & ".txt"), text.ToString(), Encoding.UTF8)

        If Destination = GReportViewer.DestinationEnum.Printer Then
            For copy As Integer = 1 To Math.Max(1, CInt(CopiesToPrinter))
                GGUI.PrintText(text.ToString(), New Font(FontFamily.GenericMonospace, 9), PrinterName, False)
            Next
        Else
            Dim viewer As New GReportViewer(If(WindowTitle <> "", WindowTitle, title), text.ToString())
            viewer.WindowState = WindowState
            viewer.Show()
        End If
    End Sub

    ''' <summary>Writes the text of each formula of a (sub)report, then the rows it reads.</summary>
    Private Sub WritePart(ByVal Text As StringBuilder, ByVal Name As String, ByVal Report As GReportPart)
        For Each formula As String In Report.Formulas.Values
            Dim match As Match = Regex.Match(formula, "^\s*([^=]*?)\s*=\s*'(.*)'\s*$", RegexOptions.Singleline)
            If match.Success AndAlso match.Groups(1).Value <> "" AndAlso match.Groups(2).Value <> "" Then
                Text.AppendLine(match.Groups(1).Value & ": " & match.Groups(2).Value.Replace("''", "'"))
            End If
        Next
        If Name = "" Then
            For Each parameter As String In m_Parameters.Values
                Dim fields() As String = parameter.Split(";"c)
                If fields.Length > 1 Then Text.AppendLine(fields(0) & ": " & fields(1))
            Next
        End If

        Dim values As New List(Of Object)
        Dim query As String = PartQuery(Name, Report, values)
        Dim dsn As Match = Regex.Match(Report.Connect, "DSN=([^;]*)", RegexOptions.IgnoreCase)
        If query = "" OrElse Not dsn.Success Then Return
        Dim rows As DataTable = Nothing
        Using db As New GBasic.GMDB()
            If Not db.Init(dsn.Groups(1).Value) OrElse Not db.ExecuteQueryWithResultNoNbr(query, rows, values.ToArray()) Then
                Text.AppendLine().AppendLine("(" & dsn.Groups(1).Value & ": " & query & " ?)")
                Return
            End If
        End Using
        WriteRows(Text, rows)
    End Sub

    ''' <summary>The rows as a table of text: a heading line, then one line per row, columns aligned.</summary>
    Private Shared Sub WriteRows(ByVal Text As StringBuilder, ByVal Rows As DataTable)
        Dim cells As New List(Of String())
        cells.Add(Rows.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).ToArray())
        For Each row As DataRow In Rows.Rows
            cells.Add(row.ItemArray.Select(Function(v) If(IsDBNull(v), "", Convert.ToString(v))).ToArray())
        Next
        Dim widths() As Integer = Enumerable.Range(0, Rows.Columns.Count).Select(Function(i) cells.Max(Function(line) line(i).Length)).ToArray()
        Text.AppendLine()
        For Each line As String() In cells
            Text.AppendLine(String.Join("  ", line.Select(Function(cell, i) cell.PadRight(widths(i)))).TrimEnd())
        Next
    End Sub

    ''' <summary>
    ''' The query of a (sub)report, kept to what its selection formula selects, its parameters
    ''' given in Values; "" when neither the layout nor the selection formula names the data.
    ''' </summary>
    Private Function PartQuery(ByVal Name As String, ByVal Report As GReportPart, ByVal Values As List(Of Object)) As String
        Dim query As String = ""
        If File.Exists(ReportFileName) Then
            Dim layout As New GBasic.GConfig()
            layout.Init(ReportFileName)
            layout.ReadString(If(Name = "", "Report", Name), "Query", "", query, False)
        End If
        Dim selection As String = Report.SelectionFormula.Trim()
        If query = "" Then
            Dim table As Match = Regex.Match(selection, "\{([^{}?.]+)\.[^{}]+\}")
            If Not table.Success Then Return ""
            query = "SELECT * FROM [" & table.Groups(1).Value & "]"
        End If
        query = WithParameters(query, Values)
        If selection = "" Then Return query
        Return "SELECT * FROM (" & query & ") WHERE " & SelectionToSql(selection, Values)
    End Function

    ''' <summary>
    ''' A selection formula as an SQL condition on the columns of the rows: {Table.Field} the
    ''' column Field, "text" and {?Name} values given in Values, "in [a, b]" a list.
    ''' </summary>
    Private Function SelectionToSql(ByVal Formula As String, ByVal Values As List(Of Object)) As String
        Dim condition As String = WithParameters(Formula, Values)
        condition = Regex.Replace(condition, """([^""]*)""", Function(m) AddValue(m.Groups(1).Value, Values))
        condition = Regex.Replace(condition, "\bin\s*\[([^\]]*)\]", "IN ($1)", RegexOptions.IgnoreCase)
        Return Regex.Replace(condition, "\{(?:[^{}.]+\.)?([^{}]+)\}", "[$1]")
    End Function

    ''' <summary>Puts the values of the parameters {?Name} in Values, the text naming them @p0, @p1, ...</summary>
    Private Function WithParameters(ByVal Text As String, ByVal Values As List(Of Object)) As String
        Return Regex.Replace(Text, "\{\?([^{}]+)\}", Function(m) AddValue(ParameterValue(m.Groups(1).Value), Values))
    End Function

    Private Shared Function AddValue(ByVal Value As Object, ByVal Values As List(Of Object)) As String
        Values.Add(Value)
        Return "@p" & (Values.Count - 1)
    End Function

    ''' <summary>The value of a parameter: a whole number, a number, True or False, or else its text; Nothing when it is not given.</summary>
    Private Function ParameterValue(ByVal Name As String) As Object
        For Each parameter As String In m_Parameters.Values
            Dim fields() As String = parameter.Split(";"c)
            If fields.Length > 1 AndAlso String.Equals(fields(0), Name, StringComparison.OrdinalIgnoreCase) Then
                Dim whole As Long
                If Long.TryParse(fields(1), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, whole) Then Return whole
                Dim number As Double
                If Double.TryParse(fields(1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) Then Return number
                If fields(1).Equals("TRUE", StringComparison.OrdinalIgnoreCase) Then Return True
                If fields(1).Equals("FALSE", StringComparison.OrdinalIgnoreCase) Then Return False
                Return fields(1)
            End If
        Next
        Return Nothing
    End Function
End Class

''' <summary>The window that shows a report written out as text (see GReportDoc).</summary>
Public Class GReportViewer
    Inherits Form

    ''' <summary>Where a report goes: a window, or the printer. Each name stands for one of the two.</summary>
    Public Enum DestinationEnum
        Screen = 0
        VideoDest = Screen
        ePreview = Screen
        Printer = 1
        PrinterDest = Printer
        ePrinter = Printer
        Pic = Printer
    End Enum

    Friend Sub New(ByVal Title As String, ByVal Report As String)
        Text = Title
        Size = New Size(800, 600)
        StartPosition = FormStartPosition.CenterScreen
        Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .WordWrap = False, .ScrollBars = ScrollBars.Both,
                                       .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 9), .Text = Report})
    End Sub
End Class
