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

    ''' <summary>"&lt;&gt;" followed by the literal.</summary>
    Public Function VBtoSQLDiff() As String
        Return "<>" & VBtoSQL(Value)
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

    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As String)
        Me.Value = Value
    End Sub

    ''' <summary>Replaces, in the value, each occurrence of a text by another.</summary>
    Public Sub Replace(ByVal Find As String, ByVal Replacement As String)
        Value = Value.Replace(Find, Replacement)
    End Sub

    ''' <summary>The value for a report formula between single quotes: its quotes are doubled.</summary>
    Public Function VBtoCR() As String
        Return Value.Replace("'", "''")
    End Function

    ''' <summary>The position (from 1) of the last occurrence of a text in the value; 0 when none.</summary>
    Public Function LastPosition(ByVal Find As String, Optional ByVal Compare As CompareMethod = CompareMethod.Binary) As Integer
        Return InStrRev(Value, Find, -1, Compare)
    End Function
End Class

Public Class GTicketCodeUsage
    Public Property CompanyCode As String
    Public Property Code As String
    Public Property Usage As Integer

    Public Sub New(ByVal CompanyCode As String, ByVal Code As String, ByVal Usage As Integer)
        Me.CompanyCode = CompanyCode
        Me.Code = Code
        Me.Usage = Usage
    End Sub

    ''' <summary>A full ticket code: the digits that end it are the usage.</summary>
    Public Sub New(Optional ByVal CompanyCode As String = "", Optional ByVal FullCode As String = "")
        Dim digits As Integer = FullCode.Length - FullCode.TrimEnd("0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c).Length
        Me.CompanyCode = CompanyCode
        Code = FullCode.Substring(0, FullCode.Length - digits)
        Usage = If(digits = 0, 0, CInt(FullCode.Substring(FullCode.Length - digits)))
    End Sub
End Class

''' <summary>The code and company that name a record of a company.</summary>
Public Class GCodeAndCompany
    Public ReadOnly Property Code As String
    Public ReadOnly Property CompanyCode As String

    Public Sub New(ByVal Code As String, ByVal CompanyCode As String)
        Me.Code = Code
        Me.CompanyCode = CompanyCode
    End Sub
End Class
