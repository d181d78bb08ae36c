' Stand-in for the transmission program that the till starts when a cash desk stops, to send the
' closed session to the head office: no head office is here. It sends nothing; it notes the command
' line it was given, a line per start, in G7ROOT/LOG/GuiTransmission.txt.
Module GuiTransmission
    Sub Main(ByVal args As String())
        Dim folder As String = IO.Path.Combine(If(Environment.GetEnvironmentVariable("G7ROOT"), "."), "LOG")
        IO.Directory.CreateDirectory(folder)
        IO.File.AppendAllText(IO.Path.Combine(folder, "GuiTransmission.txt"), String.Join(" ", args) & Environment.NewLine)
    End Sub
End Module
