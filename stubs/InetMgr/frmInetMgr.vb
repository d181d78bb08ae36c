' Stand-in for the IIS Manager program (InetMgr.exe), which does not exist on this machine.
' GUISetupLoyalty finds it under %systemroot%\Sysnative\InetSrv and starts it from its Admin IIS
' button. It shows, read only, the configuration file that the Microsoft.Web.Administration
' stand-in keeps. It is started by a path with backslashes, so it loads no assembly of its own.
Public Class frmInetMgr
    Inherits Form

    Public Sub New()
        Dim txtConfig As New TextBox()
        Dim configFile As String = System.IO.Path.Combine(Environment.GetEnvironmentVariable("systemroot"), "System32/inetsrv/config/applicationHost.config")

        txtConfig.Multiline = True
        txtConfig.ReadOnly = True
        txtConfig.ScrollBars = ScrollBars.Both
        txtConfig.Dock = DockStyle.Fill
        If System.IO.File.Exists(configFile) Then
            txtConfig.Text = System.IO.File.ReadAllText(configFile)
        End If
        Controls.Add(txtConfig)
        Text = "Internet Information Services (IIS) Manager"
        ClientSize = New System.Drawing.Size(640, 400)
    End Sub
End Class
