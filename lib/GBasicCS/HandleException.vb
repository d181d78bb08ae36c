''' <summary>
''' What a program does with an error nothing else handles: the error goes to the trace
''' (Unhandled.log) and is shown to the user.
''' </summary>
Public Class HandleException
    Private Shared ReadOnly m_Trace As New GTrace("Unhandled")

    Public Shared Sub ActivateExceptionHandler()
        AddHandler System.Windows.Forms.Application.ThreadException, Sub(sender, e) Report(e.Exception)
        AddHandler AppDomain.CurrentDomain.UnhandledException, Sub(sender, e) Report(TryCast(e.ExceptionObject, Exception))
    End Sub

    Private Shared Sub Report(ByVal Failure As Exception)
        If Failure Is Nothing Then Return
        m_Trace.Print(TraceLevel.WARNING, "{0}", Failure.ToString())
        System.Windows.Forms.MessageBox.Show(Failure.Message, "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
    End Sub
End Class
