Imports Mono.Data.Sqlite

''' <summary>
''' A fresh G7ROOT folder for one test, laid out as the start command lays it: the shipped files
''' of data/ and the database files built from their schemas.
''' </summary>
Public Class TestRoot
    Public ReadOnly Path As String = IO.Path.Combine(IO.Path.GetTempPath(), "g7test-" & Guid.NewGuid().ToString("N"))

    Public Shared ReadOnly Property DataFolder As String
        Get
            Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
        End Get
    End Property

    Public Sub New()
        For Each source As String In Directory.GetFiles(DataFolder, "*", SearchOption.AllDirectories)
            Dim target As String = IO.Path.Combine(Path, source.Substring(DataFolder.Length + 1))
            Directory.CreateDirectory(IO.Path.GetDirectoryName(target))
            If source.EndsWith(".sql") Then
                ' As the start names them: the admin component opens its database as Admin\GAdmin.mdb and
                ' looks for its control database (ModelLocalDB) as *.mdb.
                Using connection As New SqliteConnection("Data Source=" & IO.Path.ChangeExtension(target, If(target.Contains("/Admin/") OrElse target.Contains("/ModelLocalDB/"), ".mdb", ".MDB")))
                    connection.Open()
                    Using command As New SqliteCommand(File.ReadAllText(source), connection)
                        command.ExecuteNonQuery()
                    End Using
                End Using
            Else
                File.Copy(source, target)
            End If
        Next
        Environment.SetEnvironmentVariable("G7ROOT", Path)
    End Sub

    ''' <summary>Runs SQL on a database file of the root, such as DB/GData.MDB.</summary>
    Public Sub Execute(ByVal database As String, ByVal sql As String)
        Using connection As New SqliteConnection("Data Source=" & Combine(database))
            connection.Open()
            Using command As New SqliteCommand(sql, connection)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>The first column of the first row of a query on a database file of the root.</summary>
    Public Function Scalar(ByVal database As String, ByVal sql As String) As Object
        Using connection As New SqliteConnection("Data Source=" & Combine(database))
            connection.Open()
            Using command As New SqliteCommand(sql, connection)
                Return command.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Runs an action and, each time a modal window is on top, takes the next step on it (fill
    ''' its fields and click, close a message box, ...). Returns the number of steps taken.
    ''' </summary>
    Public Shared Function Answering(ByVal action As Action, ByVal ParamArray steps() As Action(Of Form)) As Integer
        Dim taken As Integer = 0
        ' The window whose step has not returned yet: a slow machine may tick again before the step runs.
        Dim unanswered As Form = Nothing
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.Modal)
                                   If dialog Is Nothing OrElse taken >= steps.Length OrElse dialog Is unanswered Then Return
                                   taken += 1
                                   ' Taken after the tick returns: a step that opens a modal window blocks, and the
                                   ' timer does not tick again while a tick is running.
                                   Dim [step] As Action(Of Form) = steps(taken - 1)
                                   unanswered = dialog
                                   dialog.BeginInvoke(Sub()
                                                          [step](dialog)
                                                          If unanswered Is dialog Then unanswered = Nothing
                                                      End Sub)
                               End Sub
        timer.Start()
        action()
        timer.Dispose()
        Return taken
    End Function

    Public Function Combine(ByVal ParamArray parts() As String) As String
        Return IO.Path.Combine({Path}.Concat(parts).ToArray())
    End Function

    ''' <summary>Waits up to the given seconds for a condition.</summary>
    Public Shared Function WaitFor(ByVal condition As Func(Of Boolean), ByVal seconds As Integer) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until condition()
            If DateTime.Now > until Then Return False
            Threading.Thread.Sleep(100)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Runs an action and answers each modal dialog it opens: the first text box gets the next of
    ''' the answers, if any, and the accept button is clicked. Returns the number of dialogs.
    ''' </summary>
    Public Shared Function AnsweringDialogs(ByVal action As Action, ByVal ParamArray answers() As String) As Integer
        Dim answered As Integer = 0
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If dialog.Visible AndAlso dialog.Modal Then
                                           If answered < answers.Length Then dialog.Controls.OfType(Of TextBox)().First().Text = answers(answered)
                                           answered += 1
                                           If dialog.AcceptButton IsNot Nothing Then dialog.AcceptButton.PerformClick() Else dialog.Close()
                                       End If
                                   Next
                               End Sub
        timer.Start()
        action()
        timer.Dispose()
        Return answered
    End Function
End Class
