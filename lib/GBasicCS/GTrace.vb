''' <summary>Levels of a trace line, from the most to the least important.</summary>
Public Enum TraceLevel
    [ERROR] = 0
    WARNING = 1
    INFORMATION = 2
    DEBUG = 3
    TLDetailed = 4
    ' The other names the code gives the levels.
    TLError = [ERROR]
    LEVEL_GERROR = [ERROR]
    TraceDataLevelError = [ERROR]
    LEVEL_GWARNING = WARNING
    TLInfo = INFORMATION
    Info = INFORMATION
    LEVEL_GINFO = INFORMATION
    TraceDataLevelInfo = INFORMATION
    TLDebug = DEBUG
    LEVEL_GDEBUG = DEBUG
    TraceDataLevelDebug = DEBUG
    tlTraceLevel3 = DEBUG
    TLVerbose = TLDetailed
    Verbose = TLDetailed
End Enum

''' <summary>The trace files of the components: each source writes its own file.</summary>
Public Enum TraceSourceEnum
    Admin
    GTRANSFERT
End Enum

''' <summary>
''' A trace file: each line gets the time, the level and the text. The file is Name.log in
''' Folder, which GBasic sets to GLocalPath\TRACE at its Init; before that the trace is dropped.
''' </summary>
Public Class GTrace
    Private Shared ReadOnly m_Lock As New Object()

    Public Shared Property Folder As String

    Public ReadOnly Property Name As String

    Public Sub New(ByVal name As String)
        Me.Name = name
    End Sub

    Public Sub New(ByVal source As TraceSourceEnum)
        Me.New(source.ToString())
    End Sub

    ''' <summary>The file of the trace.</summary>
    Public ReadOnly Property TraceFilename As String
        Get
            Return Path.Combine(If(Folder, ""), Name & ".log")
        End Get
    End Property

    Public Sub Print(ByVal level As TraceLevel, ByVal format As String, ByVal ParamArray params() As Object)
        If String.IsNullOrEmpty(Folder) Then Return
        Dim text As String = If(params Is Nothing OrElse params.Length = 0, format, String.Format(format, params))
        SyncLock m_Lock
            Directory.CreateDirectory(Folder)
            File.AppendAllText(Path.Combine(Folder, Name & ".log"), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & " " & level.ToString() & " " & text & Environment.NewLine)
        End SyncLock
    End Sub
End Class
