Public Class GGUI
    ''' <summary>An icon embedded in an assembly, found by the end of its resource name.</summary>
    Public Shared Function LoadIconFromAssembly(ByVal Name As String, ByVal Assembly As System.Reflection.Assembly) As System.Drawing.Icon
        Dim resource As String = Assembly.GetManifestResourceNames().FirstOrDefault(Function(n) n.EndsWith(Name, StringComparison.OrdinalIgnoreCase))
        If resource Is Nothing Then Return Nothing
        Return New System.Drawing.Icon(Assembly.GetManifestResourceStream(resource))
    End Function
End Class

Public Class GMessageBox
    Public Shared Function RetryCancel(ByVal Message As String, ByVal Title As String) As MsgBoxResult
        Return MsgBox(Message, MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, Title)
    End Function
End Class
