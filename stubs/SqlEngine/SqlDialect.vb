' Stand-in for the SQL dialects of MS Access (Jet) and SQL Server: the statements that the code
' builds in those dialects are turned into SQLite before SqlDatabase runs them.
'
' Rules, one for each construct that the code's SQL holds:
' - [name] becomes "name".
' - Date literals become the text 'yyyy-MM-dd HH:mm:ss', the form in which Mono.Data.Sqlite stores a
'   DateTime value, so that literals and stored dates compare as text: Access #mm/dd/yyyy# and
'   #mm/dd/yyyy hh:nn:ss#, and the SQL Server forms 'yyyy-mm-dd', 'yyyy-mm-dd hh:nn:ss',
'   'yyyy-mm-ddThh:nn:ss' and 'yyyymmdd hh:nn:ss'. A bare 'yyyymmdd' stays text: codes look the same.
' - "+" joining strings becomes "||". SQLite's "+" only adds numbers ('A'+' '+'B' gives 0). No
'   SQLite function can change what an operator does, and knowing the type of each column would
'   need the schema, so the statement is rewritten by this rule: a "+" joins strings when the
'   operand on either side of it is a string literal or the call of a function that returns text
'   (TRIM, LTRIM, RTRIM, STR, CSTR, CONVERT, MID, SUBSTRING). Every string "+" in the code has such
'   an operand (Code+' '+Label, LTRIM(RTRIM(Ticket_Code))+CStr(Ticket_Usage)); a "+" between
'   columns or numbers (Sum(SO.Amount+SO.Difference)) stays an addition.
' - SELECT TOP n ... becomes SELECT ... LIMIT n.
' - (SELECT ...) UNION (SELECT ...): SQLite takes no parentheses around the members of a compound
'   SELECT, so they are dropped.
' - MID(s, start, length) and SUBSTRING(s, start, length) become substr(...); CStr(x) becomes
'   CAST(x AS TEXT) and CONVERT(type, x) becomes CAST(x AS type).
' - table IN 'file' (Access: the table of another database file) becomes InFile<n>.table, and the
'   file is handed back to SqlDatabase, which attaches it as InFile<n> while the statement runs.
' - Str(number) and DateAdd(interval, number, date) are SQLite functions registered here.
' - True and False need no rule: SQLite reads them as 1 and 0, the values in which Mono.Data.Sqlite
'   stores a Boolean.
Imports System.Globalization
Imports System.Text
Imports Mono.Data.Sqlite

Friend NotInheritable Class SqlDialect
    ''' <summary>The schema name under which the n-th file named by "IN 'file'" is attached.</summary>
    Friend Const ExternalPrefix As String = "InFile"

    ''' <summary>The form of a date in the database: Mono.Data.Sqlite stores a DateTime so.</summary>
    Friend Const DateFormat As String = "yyyy-MM-dd HH:mm:ss"

    Private Shared ReadOnly AccessDateFormats As String() = {"M/d/yyyy", "M/d/yyyy H:m:s", "M/d/yyyy H:m"}
    Private Shared ReadOnly QuotedDateFormats As String() = {"yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd'T'HH:mm:ss", "yyyyMMdd HH:mm:ss"}

    ''' <summary>The functions whose result is text: a "+" next to a call of one joins strings.</summary>
    Private Shared ReadOnly TextFunctions As String() = {"TRIM", "LTRIM", "RTRIM", "STR", "CSTR", "CONVERT", "MID", "SUBSTRING"}

    Private Enum Kind
        Space
        Word
        Name
        Text
        Number
        Parameter
        Symbol
    End Enum

    Private Class Token
        Public Kind As Kind
        Public Text As String

        Public Sub New(ByVal Kind As Kind, ByVal Text As String)
            Me.Kind = Kind
            Me.Text = Text
        End Sub
    End Class

    ''' <summary>Registers the SQLite functions that stand for the dialects' own (Str, DateAdd).</summary>
    Friend Shared Sub RegisterFunctions()
        SqliteFunction.RegisterFunction(GetType(StrFunction))
        SqliteFunction.RegisterFunction(GetType(DateAddFunction))
    End Sub

    ''' <summary>
    ''' Turns a statement of the Access or SQL Server dialect into SQLite. ExternalFiles gets the
    ''' files that its "IN 'file'" clauses name, the n-th to be attached as InFile&lt;n&gt;.
    ''' </summary>
    Friend Shared Function Translate(ByVal Sql As String, ByVal ExternalFiles As List(Of String)) As String
        Dim tokens As List(Of Token) = Tokenize(Sql)
        JoinStrings(tokens)
        UnwrapUnionMembers(tokens)
        TopToLimit(tokens)
        RewriteFunctions(tokens)
        ExternalTables(tokens, ExternalFiles)
        Dim result As New StringBuilder()
        For Each token As Token In tokens
            result.Append(token.Text)
        Next
        Return result.ToString()
    End Function

    ''' <summary>Splits a statement into tokens; [names] and date literals are rewritten here.</summary>
    Private Shared Function Tokenize(ByVal Sql As String) As List(Of Token)
        Dim tokens As New List(Of Token)
        Dim i As Integer = 0
        While i < Sql.Length
            Dim c As Char = Sql(i)
            Dim start As Integer = i
            If Char.IsWhiteSpace(c) Then
                While i < Sql.Length AndAlso Char.IsWhiteSpace(Sql(i))
                    i += 1
                End While
                tokens.Add(New Token(Kind.Space, Sql.Substring(start, i - start)))
            ElseIf c = "'"c OrElse c = """"c Then
                i = EndOfQuoted(Sql, i)
                Dim quoted As String = Sql.Substring(start, i - start)
                If c = "'"c Then
                    tokens.Add(New Token(Kind.Text, DateLiteral(quoted.Trim("'"c), QuotedDateFormats, quoted)))
                Else
                    tokens.Add(New Token(Kind.Name, quoted))
                End If
            ElseIf c = "["c Then
                Dim close As Integer = Sql.IndexOf("]"c, i)
                If close < 0 Then close = Sql.Length - 1
                tokens.Add(New Token(Kind.Name, """" & Sql.Substring(i + 1, close - i - 1).Replace("""", """""") & """"))
                i = close + 1
            ElseIf c = "#"c AndAlso Sql.IndexOf("#"c, i + 1) > 0 Then
                Dim close As Integer = Sql.IndexOf("#"c, i + 1)
                Dim literal As String = DateLiteral(Sql.Substring(i + 1, close - i - 1), AccessDateFormats, Nothing)
                If literal Is Nothing Then
                    tokens.Add(New Token(Kind.Symbol, "#"))
                    i += 1
                Else
                    tokens.Add(New Token(Kind.Text, literal))
                    i = close + 1
                End If
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse ((c = "@"c OrElse c = ":"c) AndAlso i + 1 < Sql.Length AndAlso Char.IsLetterOrDigit(Sql(i + 1))) Then
                i += 1
                While i < Sql.Length AndAlso (Char.IsLetterOrDigit(Sql(i)) OrElse Sql(i) = "_"c)
                    i += 1
                End While
                tokens.Add(New Token(If(Char.IsLetter(c) OrElse c = "_"c, Kind.Word, Kind.Parameter), Sql.Substring(start, i - start)))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < Sql.Length AndAlso Char.IsDigit(Sql(i + 1))) Then
                While i < Sql.Length AndAlso (Char.IsLetterOrDigit(Sql(i)) OrElse Sql(i) = "."c)
                    i += 1
                End While
                tokens.Add(New Token(Kind.Number, Sql.Substring(start, i - start)))
            Else
                Dim pair As String = If(i + 1 < Sql.Length, Sql.Substring(i, 2), "")
                If pair = "<=" OrElse pair = ">=" OrElse pair = "<>" OrElse pair = "!=" OrElse pair = "||" Then
                    tokens.Add(New Token(Kind.Symbol, pair))
                    i += 2
                Else
                    tokens.Add(New Token(Kind.Symbol, c.ToString()))
                    i += 1
                End If
            End If
        End While
        Return tokens
    End Function

    ''' <summary>The position after the quoted text that starts at Start; a doubled quote is part of it.</summary>
    Private Shared Function EndOfQuoted(ByVal Sql As String, ByVal Start As Integer) As Integer
        Dim quote As Char = Sql(Start)
        Dim i As Integer = Start + 1
        While i < Sql.Length
            If Sql(i) = quote Then
                If i + 1 < Sql.Length AndAlso Sql(i + 1) = quote Then
                    i += 2
                    Continue While
                End If
                Return i + 1
            End If
            i += 1
        End While
        Return Sql.Length
    End Function

    ''' <summary>The date in Value as a literal of the database's form, or Otherwise when Value is no date.</summary>
    Private Shared Function DateLiteral(ByVal Value As String, ByVal Formats As String(), ByVal Otherwise As String) As String
        Dim result As DateTime
        If DateTime.TryParseExact(Value.Trim(), Formats, CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then
            Return "'" & result.ToString(DateFormat, CultureInfo.InvariantCulture) & "'"
        End If
        Return Otherwise
    End Function

    ''' <summary>The index of the next (Direction 1) or previous (-1) token that is not space, or -1.</summary>
    Private Shared Function Skip(ByVal Tokens As List(Of Token), ByVal Index As Integer, ByVal Direction As Integer) As Integer
        Dim i As Integer = Index + Direction
        While i >= 0 AndAlso i < Tokens.Count
            If Tokens(i).Kind <> Kind.Space Then Return i
            i += Direction
        End While
        Return -1
    End Function

    Private Shared Function IsWord(ByVal Tokens As List(Of Token), ByVal Index As Integer, ByVal ParamArray Words() As String) As Boolean
        If Index < 0 OrElse Tokens(Index).Kind <> Kind.Word Then Return False
        Return Array.IndexOf(Words, Tokens(Index).Text.ToUpperInvariant()) >= 0
    End Function

    Private Shared Function IsSymbol(ByVal Tokens As List(Of Token), ByVal Index As Integer, ByVal Symbol As String) As Boolean
        Return Index >= 0 AndAlso Tokens(Index).Kind = Kind.Symbol AndAlso Tokens(Index).Text = Symbol
    End Function

    ''' <summary>The index of the parenthesis that closes the one at Open, or -1.</summary>
    Private Shared Function Closing(ByVal Tokens As List(Of Token), ByVal Open As Integer) As Integer
        Dim depth As Integer = 0
        For i As Integer = Open To Tokens.Count - 1
            If IsSymbol(Tokens, i, "(") Then depth += 1
            If IsSymbol(Tokens, i, ")") Then depth -= 1
            If depth = 0 Then Return i
        Next
        Return -1
    End Function

    ''' <summary>The index of the parenthesis that opens the one at Close, or -1.</summary>
    Private Shared Function Opening(ByVal Tokens As List(Of Token), ByVal Close As Integer) As Integer
        Dim depth As Integer = 0
        For i As Integer = Close To 0 Step -1
            If IsSymbol(Tokens, i, ")") Then depth += 1
            If IsSymbol(Tokens, i, "(") Then depth -= 1
            If depth = 0 Then Return i
        Next
        Return -1
    End Function

    ''' <summary>The index of the first comma between From and Before at their own level, or -1.</summary>
    Private Shared Function NextComma(ByVal Tokens As List(Of Token), ByVal From As Integer, ByVal Before As Integer) As Integer
        Dim depth As Integer = 0
        For i As Integer = From To Before - 1
            If IsSymbol(Tokens, i, "(") Then depth += 1
            If IsSymbol(Tokens, i, ")") Then depth -= 1
            If depth = 0 AndAlso IsSymbol(Tokens, i, ",") Then Return i
        Next
        Return -1
    End Function

    Private Shared Sub Remove(ByVal Tokens As List(Of Token), ByVal Index As Integer)
        Tokens(Index) = New Token(Kind.Space, "")
    End Sub

    ''' <summary>A "+" with a string operand (a literal or a text function's call) joins strings: "||".</summary>
    Private Shared Sub JoinStrings(ByVal Tokens As List(Of Token))
        For i As Integer = 0 To Tokens.Count - 1
            If IsSymbol(Tokens, i, "+") AndAlso (IsTextBefore(Tokens, Skip(Tokens, i, -1)) OrElse IsTextAfter(Tokens, Skip(Tokens, i, 1))) Then
                Tokens(i).Text = "||"
            End If
        Next
    End Sub

    ''' <summary>Whether the operand that ends at Index is text: a literal or the call of a text function.</summary>
    Private Shared Function IsTextBefore(ByVal Tokens As List(Of Token), ByVal Index As Integer) As Boolean
        If Index < 0 Then Return False
        If Tokens(Index).Kind = Kind.Text Then Return True
        If Not IsSymbol(Tokens, Index, ")") Then Return False
        Dim open As Integer = Opening(Tokens, Index)
        Return open >= 0 AndAlso IsWord(Tokens, Skip(Tokens, open, -1), TextFunctions)
    End Function

    ''' <summary>Whether the operand that starts at Index is text: a literal or the call of a text function.</summary>
    Private Shared Function IsTextAfter(ByVal Tokens As List(Of Token), ByVal Index As Integer) As Boolean
        If Index < 0 Then Return False
        If Tokens(Index).Kind = Kind.Text Then Return True
        Return IsWord(Tokens, Index, TextFunctions) AndAlso IsSymbol(Tokens, Skip(Tokens, Index, 1), "(")
    End Function

    ''' <summary>Drops the parentheses around the SELECTs that UNION (EXCEPT, INTERSECT) joins.</summary>
    Private Shared Sub UnwrapUnionMembers(ByVal Tokens As List(Of Token))
        For i As Integer = 0 To Tokens.Count - 1
            If Not IsSymbol(Tokens, i, "(") OrElse Not IsWord(Tokens, Skip(Tokens, i, 1), "SELECT") Then Continue For
            Dim before As Integer = Skip(Tokens, i, -1)
            If before >= 0 AndAlso Not IsWord(Tokens, before, "UNION", "ALL", "EXCEPT", "INTERSECT") Then Continue For
            Dim close As Integer = Closing(Tokens, i)
            If close < 0 Then Continue For
            Dim after As Integer = Skip(Tokens, close, 1)
            If after < 0 OrElse IsSymbol(Tokens, after, ";") OrElse IsWord(Tokens, after, "UNION", "EXCEPT", "INTERSECT", "ORDER") Then
                Tokens(i) = New Token(Kind.Space, " ")
                Tokens(close) = New Token(Kind.Space, " ")
            End If
        Next
    End Sub

    ''' <summary>SELECT [DISTINCT] TOP n ... becomes SELECT [DISTINCT] ... LIMIT n.</summary>
    Private Shared Sub TopToLimit(ByVal Tokens As List(Of Token))
        Dim i As Integer = -1
        While i + 1 < Tokens.Count
            i += 1
            If Not IsWord(Tokens, i, "TOP") OrElse Not IsWord(Tokens, Skip(Tokens, i, -1), "SELECT", "DISTINCT", "ALL") Then Continue While
            Dim count As Integer = Skip(Tokens, i, 1)
            If count < 0 OrElse Tokens(count).Kind <> Kind.Number Then Continue While
            ' The SELECT ends at the parenthesis that closes its level, at a ";" or at the end.
            Dim depth As Integer = 0
            Dim last As Integer = count + 1
            While last < Tokens.Count
                If IsSymbol(Tokens, last, "(") Then depth += 1
                If IsSymbol(Tokens, last, ")") Then
                    If depth = 0 Then Exit While
                    depth -= 1
                End If
                If depth = 0 AndAlso IsSymbol(Tokens, last, ";") Then Exit While
                last += 1
            End While
            Tokens.InsertRange(last, {New Token(Kind.Space, " "), New Token(Kind.Word, "LIMIT"), New Token(Kind.Space, " "), New Token(Kind.Number, Tokens(count).Text)})
            Remove(Tokens, i)
            Remove(Tokens, count)
        End While
    End Sub

    ''' <summary>MID and SUBSTRING become substr; CStr(x) and CONVERT(type, x) become CAST.</summary>
    Private Shared Sub RewriteFunctions(ByVal Tokens As List(Of Token))
        Dim i As Integer = -1
        While i + 1 < Tokens.Count
            i += 1
            If Tokens(i).Kind <> Kind.Word Then Continue While
            Dim open As Integer = Skip(Tokens, i, 1)
            If Not IsSymbol(Tokens, open, "(") Then Continue While
            Dim close As Integer = Closing(Tokens, open)
            If close < 0 Then Continue While
            Select Case Tokens(i).Text.ToUpperInvariant()
                Case "MID", "SUBSTRING"
                    Tokens(i).Text = "substr"
                Case "CSTR"
                    Tokens(i).Text = "CAST"
                    Tokens.InsertRange(close, {New Token(Kind.Space, " "), New Token(Kind.Word, "AS"), New Token(Kind.Space, " "), New Token(Kind.Word, "TEXT")})
                Case "CONVERT"
                    ' CONVERT(type, expression[, style]): the style of a date's text is not kept.
                    Dim comma As Integer = NextComma(Tokens, open + 1, close)
                    If comma < 0 Then Continue While
                    Dim styleComma As Integer = NextComma(Tokens, comma + 1, close)
                    Dim expressionEnd As Integer = If(styleComma < 0, close, styleComma)
                    Dim type As List(Of Token) = Tokens.GetRange(open + 1, comma - open - 1)
                    Dim expression As List(Of Token) = Tokens.GetRange(comma + 1, expressionEnd - comma - 1)
                    Tokens(i).Text = "CAST"
                    Tokens.RemoveRange(open + 1, close - open - 1)
                    expression.AddRange({New Token(Kind.Space, " "), New Token(Kind.Word, "AS"), New Token(Kind.Space, " ")})
                    expression.AddRange(type)
                    Tokens.InsertRange(open + 1, expression)
            End Select
        End While
    End Sub

    ''' <summary>table IN 'file' becomes InFile&lt;n&gt;.table; the file is added to Files.</summary>
    Private Shared Sub ExternalTables(ByVal Tokens As List(Of Token), ByVal Files As List(Of String))
        For i As Integer = 0 To Tokens.Count - 1
            If Not IsWord(Tokens, i, "IN") Then Continue For
            Dim file As Integer = Skip(Tokens, i, 1)
            Dim table As Integer = Skip(Tokens, i, -1)
            If file < 0 OrElse Tokens(file).Kind <> Kind.Text OrElse table < 0 Then Continue For
            If Tokens(table).Kind <> Kind.Word AndAlso Tokens(table).Kind <> Kind.Name Then Continue For
            Tokens(table).Text = ExternalPrefix & Files.Count & "." & Tokens(table).Text
            Dim quoted As String = Tokens(file).Text
            Files.Add(quoted.Substring(1, quoted.Length - 2).Replace("''", "'"))
            Remove(Tokens, i)
            Remove(Tokens, file)
        Next
    End Sub
End Class

''' <summary>Access's Str(number): the number as text, with a leading space when it is not negative.</summary>
<SqliteFunction(Name:="STR", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class StrFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(ByVal args() As Object) As Object
        If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
        Dim number As Double = Convert.ToDouble(args(0), CultureInfo.InvariantCulture)
        Return If(number < 0, "", " ") & Convert.ToString(args(0), CultureInfo.InvariantCulture)
    End Function
End Class

''' <summary>
''' Access's DateAdd(interval, number, date), with its intervals ('yyyy', 'q', 'm', 'y', 'd', 'w',
''' 'ww', 'h', 'n', 's'); the result is a date in the database's form.
''' </summary>
<SqliteFunction(Name:="DATEADD", Arguments:=3, FuncType:=FunctionType.Scalar)>
Friend Class DateAddFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(ByVal args() As Object) As Object
        If args(1) Is Nothing OrElse IsDBNull(args(1)) OrElse args(2) Is Nothing OrElse IsDBNull(args(2)) Then Return DBNull.Value
        Dim value As DateTime = Convert.ToDateTime(args(2), CultureInfo.InvariantCulture)
        Dim result As DateTime = DateAndTime.DateAdd(CStr(args(0)), Convert.ToDouble(args(1), CultureInfo.InvariantCulture), value)
        Return result.ToString(SqlDialect.DateFormat, CultureInfo.InvariantCulture)
    End Function
End Class
