''' <summary>The engine's file, number and text helpers, and the station's stored values.</summary>
Partial Public Class GGBasic
    Private m_InternalRefCount As Integer

    ''' <summary>The folder of the running program.</summary>
    Public Shared Function GetExePath() As String
        Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c)
    End Function

    ''' <summary>The help files' folder, G7Path\Help.</summary>
    Public ReadOnly Property GHelpPath As String
        Get
            Return ConcatDirectoryFile(G7Path, "Help")
        End Get
    End Property

    ''' <summary>GBasic.ini of the data root: the database login and the language.</summary>
    Public ReadOnly Property Config As New GConfig()

    Private Function ConfigValue(ByVal Key As String) As String
        Dim value As String = ""
        Config.ReadString("Database", Key, "", value, False)
        Return value
    End Function

    Public ReadOnly Property UserName As String
        Get
            Return ConfigValue("UserName")
        End Get
    End Property

    Public ReadOnly Property Password As String
        Get
            Return ConfigValue("Password")
        End Get
    End Property

    Public ReadOnly Property Language As String
        Get
            Return ConfigValue("Language")
        End Get
    End Property

    ''' <summary>A new reference for a record or a folder: 15 digits (time and a counter), so a Double holds it exactly.</summary>
    Public ReadOnly Property InternalRef As String
        Get
            m_InternalRefCount = (m_InternalRefCount + 1) Mod 1000
            Return DateTime.Now.ToString("yyMMddHHmmss") & Format(m_InternalRefCount, "000")
        End Get
    End Property

    ''' <summary>GBasic.INI of the station (GLocalPath\LocalIni): the values kept on this computer.</summary>
    Private ReadOnly Property StationConfig As GConfig
        Get
            Dim result As New GConfig()
            result.Init(ConcatDirectoryFile(GLocalPath, "LocalIni\GBasic.INI"))
            Return result
        End Get
    End Property

    ''' <summary>The key that names this station's cash desk; False when the station has none.</summary>
    Public Function LockKey(ByRef Key As String) As Boolean
        Return StationConfig.ReadString("Station", "LockKey", "", Key, False) AndAlso Key <> ""
    End Function

    ''' <summary>The number of the last ticket this station printed.</summary>
    Public Function LockKey(ByRef Key As GBString) As Boolean
        Dim text As String = ""
        LockKey = LockKey(text)
        Key.Value = text
    End Function

    Public Function LastTicketProducedRead(ByRef TicketNumber As Integer) As Boolean
        ' A station that has not produced a ticket yet reads 0.
        StationConfig.ReadLong("Sale", "LastTicketProduced", 0, TicketNumber)
        Return True
    End Function

    Public Function LastTicketProducedStore(ByVal TicketNumber As Integer) As Boolean
        Return StationConfig.WriteString("Sale", "LastTicketProduced", CStr(TicketNumber))
    End Function

    ''' <summary>Splits a full file name into its folder and its file name.</summary>
    Public Sub AnalyzePath(ByVal FullName As String, ByRef Folder As String, ByRef FileName As String)
        Dim position As Integer = Math.Max(FullName.LastIndexOf("\"c), FullName.LastIndexOf("/"c))
        Folder = If(position < 0, "", FullName.Substring(0, position))
        FileName = FullName.Substring(position + 1)
    End Sub

    Public Function MakeDirectory(ByVal Folder As String) As Boolean
        Try
            Directory.CreateDirectory(SqlEngine.OnDisk(Folder))
            Return True
        Catch ex As Exception
            [Error].InitWithString(ex.Message, EErrorLevel.EError, "GGBasic", "MakeDirectory", Folder, "", 0, "")
            Return False
        End Try
    End Function

    ''' <summary>Makes a folder and its parents; ShowError shows why it can't.</summary>
    Public Function MakePath(ByVal Folder As String, Optional ByVal ShowError As Boolean = False) As Boolean
        If MakeDirectory(Folder) Then Return True
        If ShowError Then MsgBox([Error].ToString(), MsgBoxStyle.Exclamation)
        Return False
    End Function

    Public Function CopyFile(ByVal Source As String, ByVal Destination As String, Optional ByVal Overwrite As Boolean = False) As Boolean
        Try
            File.Copy(SqlEngine.OnDisk(Source), SqlEngine.OnDisk(Destination), Overwrite)
            Return True
        Catch ex As Exception
            [Error].InitWithString(ex.Message, EErrorLevel.EError, "GGBasic", "CopyFile", Source, "", 0, "")
            Return False
        End Try
    End Function

    ''' <summary>Deletes a folder and all it holds.</summary>
    Public Function DeleteAllDirectory(ByVal Folder As String) As Boolean
        Folder = SqlEngine.OnDisk(Folder)
        Try
            If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
            Return True
        Catch ex As Exception
            [Error].InitWithString(ex.Message, EErrorLevel.EError, "GGBasic", "DeleteAllDirectory", Folder, "", 0, "")
            Return False
        End Try
    End Function

    ''' <summary>Deletes the files of a folder that match the pattern, but those named in ExceptFiles.</summary>
    Public Function DeleteFilesInDirectory(ByVal Folder As String, Optional ByVal Pattern As String = "*.*", Optional ByVal ExceptFiles As Collection = Nothing) As Boolean
        Folder = SqlEngine.OnDisk(Folder)
        If Not Directory.Exists(Folder) Then Return True
        Dim kept As New List(Of String)
        If ExceptFiles IsNot Nothing Then
            For Each name As Object In ExceptFiles
                kept.Add(CStr(name).ToUpperInvariant())
            Next
        End If
        Try
            For Each fileName As String In SqlEngine.GetFiles(Folder, Pattern)
                If Not kept.Contains(Path.GetFileName(fileName).ToUpperInvariant()) Then File.Delete(fileName)
            Next
            Return True
        Catch ex As Exception
            [Error].InitWithString(ex.Message, EErrorLevel.EError, "GGBasic", "DeleteFilesInDirectory", Folder, "", 0, "")
            Return False
        End Try
    End Function

    ''' <summary>True when a Visual Basic collection has an item with the key.</summary>
    Public Function ExistColItem(ByVal Items As Collection, ByVal Key As String) As Boolean
        Return Items IsNot Nothing AndAlso Items.Contains(Key)
    End Function

    ''' <summary>The text cut or padded with spaces to Length characters.</summary>
    Public Function Tabul(ByVal Text As String, ByVal Length As Integer) As String
        Return Left(If(Text, ""), Length).PadRight(Length)
    End Function

    ''' <summary>A text for a report formula between single quotes: its quotes are doubled.</summary>
    Public Function VBtoCR(ByVal Text As String) As String
        Return If(Text, "").Replace("'", "''")
    End Function

    ''' <summary>A number typed by the user or read from a cell; empty or not a number gives 0.</summary>
    Public Function StringToDouble(ByVal Value As Object) As Double
        Dim result As Double = 0
        Dim text As String = If(Value Is Nothing OrElse TypeOf Value Is DBNull, "", CStr(Value)).Trim()
        If Not Double.TryParse(text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, result) Then
            Double.TryParse(text, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, result)
        End If
        Return result
    End Function

    Public Function StringToInteger(ByVal Value As Object) As Integer
        Return CInt(Math.Round(StringToDouble(Value)))
    End Function

    ''' <summary>The numbers compared to within a millionth, so that sums of amounts compare right.</summary>
    Private Const DoublePrecision As Double = 0.000001

    Public Function IsDoubleEQ(ByVal Value1 As Double, ByVal Value2 As Double) As Boolean
        Return Math.Abs(Value1 - Value2) < DoublePrecision
    End Function

    Public Function IsDoubleNE(ByVal Value1 As Double, ByVal Value2 As Double) As Boolean
        Return Not IsDoubleEQ(Value1, Value2)
    End Function

    Public Function IsDoubleGE(ByVal Value1 As Double, ByVal Value2 As Double) As Boolean
        Return Value1 > Value2 - DoublePrecision
    End Function

    Public Function IsDoubleGT(ByVal Value1 As Double, ByVal Value2 As Double) As Boolean
        Return Value1 > Value2 + DoublePrecision
    End Function

    Public Function IsDoubleLT(ByVal Value1 As Double, ByVal Value2 As Double) As Boolean
        Return Value1 < Value2 - DoublePrecision
    End Function

    ''' <summary>
    ''' The value rounded to a multiple of Precision (0 keeps it), the same way on both sides of 0:
    ''' to the nearest (halves away from zero), up or down in absolute value.
    ''' </summary>
    Public Function RoundDoubleWithPrecisionSym(ByVal Value As Double, ByVal Precision As Double, Optional ByVal Mode As ERoundDoubleMode = ERoundDoubleMode.Nearest) As Double
        If Precision = 0 Then Return Value
        Dim units As Double = Math.Abs(Value) / Precision
        Select Case Mode
            Case ERoundDoubleMode.Up
                units = Math.Ceiling(units - DoublePrecision)
            Case ERoundDoubleMode.Down
                units = Math.Floor(units + DoublePrecision)
            Case Else
                units = Math.Round(units + DoublePrecision, MidpointRounding.AwayFromZero)
        End Select
        Return Math.Sign(Value) * units * Precision
    End Function

    ''' <summary>
    ''' The value rounded to a multiple of Precision (0 keeps it), the same way whatever its sign:
    ''' to the nearest (halves upwards), up or down.
    ''' </summary>
    Public Function RoundDoubleWithPrecisionAsym(ByVal Value As Double, ByVal Precision As Double, Optional ByVal Mode As ERoundDoubleMode = ERoundDoubleMode.Nearest) As Double
        If Precision = 0 Then Return Value
        Dim units As Double = Value / Precision
        Select Case Mode
            Case ERoundDoubleMode.Up
                units = Math.Ceiling(units - DoublePrecision)
            Case ERoundDoubleMode.Down
                units = Math.Floor(units + DoublePrecision)
            Case Else
                units = Math.Floor(units + 0.5 + DoublePrecision)
        End Select
        Return units * Precision
    End Function

    ''' <summary>The Access workgroup file of the databases (GBasic.ini [Database] SystemDB).</summary>
    Public ReadOnly Property SystemDB As String
        Get
            Dim value As String = ""
            Config.ReadString("Database", "SystemDB", "", value, False)
            Return value
        End Get
    End Property

    ''' <summary>SQL functions written for the engine a database runs on.</summary>
    Public ReadOnly Property SQLConverter As New GSQLConverter()

    ''' <summary>The dongle (hardware key) check.</summary>
    Public ReadOnly Property Dongle As New GDongle()
End Class

''' <summary>SQL functions written for the engine a database runs on.</summary>
Public Class GSQLConverter
    ''' <summary>The expression as text.</summary>
    Public Function GCStr(ByVal BaseType As EDBDriverType, ByVal Expression As String) As String
        If BaseType = EDBDriverType.GDBDRIVER_SQLServer Then Return "CONVERT(varchar, " & Expression & ")"
        Return "CStr(" & Expression & ")"
    End Function

    ''' <summary>Length characters of the expression from Start (from 1).</summary>
    Public Function GMid(ByVal BaseType As EDBDriverType, ByVal Expression As String, ByVal Start As String, ByVal Length As String) As String
        If BaseType = EDBDriverType.GDBDRIVER_SQLServer Then Return "SUBSTRING(" & Expression & ", " & Start & ", " & Length & ")"
        Return "Mid(" & Expression & ", " & Start & ", " & Length & ")"
    End Function
End Class

''' <summary>
''' The check of the dongle, the hardware key that a company flagged WithDongle needs. No dongle
''' can be read on this computer, so the check says so and fails.
''' </summary>
Public Class GDongle
    Public Function CheckDongleMsgBox(ByVal CompanyCode As Short, Optional ByVal ShowMessage As Boolean = True, Optional ByVal Timeout As Integer = 0) As Boolean
        If ShowMessage Then MsgBox("No dongle found for company " & CompanyCode, MsgBoxStyle.Critical)
        Return False
    End Function
End Class
