' Stand-in for the version programs (G7Version.exe and GVersion.exe, one program here under both
' names) that the admin component runs with -admin beside it when it activates a season: on
' Windows they bring the season's data up to the version of the installed programs. This build
' has one version, so there is nothing to bring up: the stand-in says so and ends.
Module Program
    Function Main(ByVal args() As String) As Integer
        Console.WriteLine("{0} {1}: the data is at the version of this build", IO.Path.GetFileName(AppDomain.CurrentDomain.FriendlyName.Replace("\"c, "/"c)), String.Join(" ", args))
        Return 0
    End Function
End Module
