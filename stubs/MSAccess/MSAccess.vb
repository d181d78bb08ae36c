' Stand-in for MS Access, the database program that the admin component's shift list opens a
' shift file in (the program that the registry names under
' HKLM\SOFTWARE\Classes\Applications\MSACCESS.EXE\shell\open\command). It shows nothing: it notes
' the database it was given and the number of rows of each of its tables, in
' G7ROOT/LOG/MSAccess.txt. Run with /register, it enters itself under that key as Access's setup
' does.
Module MSAccess
    Function Main(ByVal args As String()) As Integer
        If args.Length = 1 AndAlso args(0) = "/register" Then
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Classes\Applications\MSACCESS.EXE\shell\open\command")
                key.SetValue("", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MSAccess.exe") & " ""%1""")
            End Using
            Return 0
        End If
        Dim folder As String = IO.Path.Combine(If(Environment.GetEnvironmentVariable("G7ROOT"), "."), "LOG")
        Dim lines As New List(Of String) From {String.Join(" ", args)}
        Try
            Using database As New SqlEngine.SqlDatabase(args(0))
                For Each table As DataRow In database.Query("SELECT name FROM sqlite_master WHERE type = 'table' ORDER BY name").Rows
                    lines.Add(String.Format("  {0}: {1} rows", table(0), database.Query("SELECT COUNT(*) FROM """ & CStr(table(0)) & """").Rows(0)(0)))
                Next
            End Using
        Catch ex As Exception
            lines.Add("  " & ex.Message)
        End Try
        IO.Directory.CreateDirectory(folder)
        IO.File.AppendAllLines(IO.Path.Combine(folder, "MSAccess.txt"), lines)
        Return 0
    End Function
End Module
