''' <summary>
''' The data roots of this computer that the admin component moves (the registry keys of the
''' installation on Windows): GPath (the working data), GCurrentPath (the current season's data)
''' and GSharedPath (the databases shared by the cash desks). They are kept as Key=Value lines in
''' G7ROOT/LocalIni/GG7.INI; a root not kept there is G7ROOT itself.
''' </summary>
Public Class GG7
    Private Shared ReadOnly Property Root As String
        Get
            Return If(Environment.GetEnvironmentVariable("G7ROOT"), "C:\Geski7")
        End Get
    End Property

    Private Shared ReadOnly Property Store As String
        Get
            Return Path.Combine(Root, "LocalIni", "GG7.INI")
        End Get
    End Property

    Private Shared Function Read(ByVal Key As String) As String
        If File.Exists(Store) Then
            For Each line As String In File.ReadAllLines(Store)
                If line.StartsWith(Key & "=", StringComparison.OrdinalIgnoreCase) Then Return line.Substring(Key.Length + 1)
            Next
        End If
        Return Root
    End Function

    Private Shared Sub Write(ByVal Key As String, ByVal Value As String)
        Dim lines As New List(Of String)
        If File.Exists(Store) Then lines.AddRange(File.ReadAllLines(Store).Where(Function(l) Not l.StartsWith(Key & "=", StringComparison.OrdinalIgnoreCase)))
        lines.Add(Key & "=" & Value)
        Directory.CreateDirectory(Path.GetDirectoryName(Store))
        File.WriteAllLines(Store, lines)
    End Sub

    Public Shared Function GetGPath() As String
        Return Read("GPath")
    End Function

    Public Shared Function GetGCurrentPath() As String
        Return Read("GCurrentPath")
    End Function

    Public Shared Function GetGSharedPath() As String
        Return Read("GSharedPath")
    End Function

    Public Shared Sub SetGPath(ByVal Value As String)
        Write("GPath", Value)
    End Sub

    Public Shared Sub SetGCurrentPath(ByVal Value As String)
        Write("GCurrentPath", Value)
    End Sub

    Public Shared Sub SetGSharedPath(ByVal Value As String)
        Write("GSharedPath", Value)
    End Sub

    ''' <summary>The folder of the service packs, under the shared root.</summary>
    Public Shared Function GetServicePackFolder() As String
        Return Path.Combine(GetGSharedPath(), "ServicePack")
    End Function
End Class
