''' <summary>Levels of a trace line, from the most to the least important.</summary>
Public Enum TraceLevel
    WARNING = 1
    INFORMATION = 2
    DEBUG = 3
    TLDetailed = 4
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

    Public Sub Print(ByVal level As TraceLevel, ByVal format As String, ByVal ParamArray params() As Object)
        If String.IsNullOrEmpty(Folder) Then Return
        Dim text As String = If(params Is Nothing OrElse params.Length = 0, format, String.Format(format, params))
        SyncLock m_Lock
            Directory.CreateDirectory(Folder)
            File.AppendAllText(Path.Combine(Folder, Name & ".log"), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & " " & level.ToString() & " " & text & Environment.NewLine)
        End SyncLock
    End Sub
End Class
