''' <summary>A string value, and its form in SQL.</summary>
Public Class GBString
    Public Property Value As String = ""

    ''' <summary>A value read from a database field, a column or a plain value; Null gives "".</summary>
    Public Shared Function ConvertFromSQL(ByVal Field As Object) As String
        Dim value As Object = GBConvert.FieldValue(Field)
        Return If(value Is Nothing, "", CStr(value))
    End Function

    Public Sub SQLToVB(ByVal Field As Object)
        Value = ConvertFromSQL(Field)
    End Sub

    ''' <summary>A string as an SQL literal: quoted, with its quotes doubled.</summary>
    Public Shared Function VBtoSQL(ByVal Value As String) As String
        Return "'" & If(Value, "").Replace("'", "''") & "'"
    End Function

    Public Function VBtoSQL(Optional ByVal BaseType As EDBDriverType = EDBDriverType.GDBDRIVER_Access) As String
        Return VBtoSQL(Value)
    End Function

    ''' <summary>"=" followed by the literal, to end a WHERE condition.</summary>
    Public Shared Function VBtoSQLEgal(ByVal Value As String) As String
        Return "=" & VBtoSQL(Value)
    End Function

    Public Function VBtoSQLEgal() As String
        Return VBtoSQLEgal(Value)
    End Function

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
