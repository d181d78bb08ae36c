''' <summary>A string value.</summary>
Public Class GBString
    Public Property Value As String = ""

    ''' <summary>
    ''' Splits Value at the first Separator: Before gets the text before it, After the text after
    ''' it. Without a Separator, Before gets the whole value and After is empty.
    ''' </summary>
    Public Sub Separate(ByVal Separator As String, ByRef Before As String, ByRef After As String, Optional ByVal Compare As CompareMethod = CompareMethod.Binary)
        Dim position As Integer = InStr(1, Value, Separator, Compare)
        If position = 0 Then
            Before = Value
            After = ""
        Else
            Before = Left(Value, position - 1)
            After = Mid(Value, position + Len(Separator))
        End If
    End Sub
End Class

''' <summary>An integer value.</summary>
Public Class GBInteger
    Public Property Value As Integer
End Class
