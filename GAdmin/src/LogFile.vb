' Sends GAdmin trace output to one shared GTrace for the Admin source, choosing the level from a
' status flag and adding separator banners for chapters and sections.
Imports GBasicCS
Public Class LogFile
#Region "Trace and debug"
  Private Shared trace As GBasicCS.GTrace = New GBasicCS.GTrace(GBasicCS.TraceSourceEnum.Admin)

  Public Shared Sub Log(ByVal level As GBasicCS.TraceLevel, ByVal msg As String)
    trace.Print(level, msg)
  End Sub
  Public Shared Sub Log(ByVal level As GBasicCS.TraceLevel, ByVal format As String, ByVal ParamArray args() As Object)
    trace.Print(level, format, args)
  End Sub

  ''' <summary>
  ''' A failed status is always logged at TLError, whatever level was requested.
  ''' </summary>
  Public Shared Sub LogStatus(ByVal level As GBasicCS.TraceLevel, ByVal msg As String, ByVal StatusOK As Boolean)
    If StatusOK Then
      Log(level, msg)
    Else
      Log(GBasicCS.TraceLevel.TLError, msg)
    End If
  End Sub

  Public Shared Sub LogChapter(ByVal title As String)
    Log(GBasicCS.TraceLevel.TLInfo, New String("-"c, 65))
    Log(GBasicCS.TraceLevel.TLInfo, title)
  End Sub

  ''' <summary>
  ''' Frames the title with two lines of 80 equals signs, while LogChapter puts a single line of 65
  ''' dashes before its title.
  ''' </summary>
  Public Shared Sub LogSection(ByVal title As String)
    Log(GBasicCS.TraceLevel.TLInfo, New String("="c, 80))
    Log(GBasicCS.TraceLevel.TLInfo, title)
    Log(GBasicCS.TraceLevel.TLInfo, New String("="c, 80))
  End Sub

#End Region '"Trace And Debug"
End Class
