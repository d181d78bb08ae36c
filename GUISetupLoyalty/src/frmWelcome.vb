' Installs or updates a web service under IIS from files shipped next to the setup program. On
' load the form finds the IIS manager executable, and from that and the presence of the service
' folder it picks one of three modes. The deploy button then runs these steps in order: it
' refreshes the service's bin folder, copies the service files, creates the IIS objects and a
' desktop shortcut on new installs only, and writes version.txt last. Every step reports through
' Trace, which feeds both the on-screen text box and a log file that is cleared at the start of
' each run.
Imports System.IO

Public Class frmWelcome
    ''' <summary>
    ''' Chosen once in frmWelcome_Load. EError disables deployment and leaves the welcome label
    ''' blank.
    ''' </summary>
    Private Enum ESetupMode
        EError = 0
        ENewInstall = 1
        EUpdate = 2
    End Enum

    ''' <summary>
    ''' Starts as a new install. Load changes it to EError when no IIS manager is found, or to
    ''' EUpdate when the service folder already exists.
    ''' </summary>
    Private mode As ESetupMode = ESetupMode.ENewInstall
    ''' <summary>
    ''' Gates both the text box output and the log file writes in Trace.
    ''' </summary>
    Private traceEnabled As Boolean = True
    Private logFile As GLogFile
    ''' <summary>
    ''' Full path of InetMgr.exe found at load, started by the IIS admin button.
    ''' </summary>
    Private _commandRunIISConfig As String

    Private Const APP_POOL As String = "Torvozo"
    Private Const WEB_SITE As String = "Loyalty"
    ''' <summary>
    ''' Used both as a folder under the site root and, with forward slashes, as the IIS application
    ''' path.
    ''' </summary>
    Private Const WebServiceRelativePath As String = "com\torvozo\g7\LoyaltyClient"

    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        Me.Close()
    End Sub

    Private Sub frmWelcome_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The log lives under the root folder's Log subfolder. GLogFile creates that folder if it
        ' is missing.
        logFile = New GLogFile(Path.Combine(GetG7RootPath, "Log"), "GUISetupLoyalty.log")
        Dim regsvcsPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "InetSrv\InetMgr.exe")
        ' A 32-bit process on 64-bit Windows is redirected away from the real System32, and the
        ' Sysnative alias reaches it. Checking both paths finds IIS from either bitness.
        Dim regsvcsSysnativePath As String = Path.Combine(Environment.ExpandEnvironmentVariables("%systemroot%\Sysnative"), "InetSrv\InetMgr.exe")

        If File.Exists(regsvcsPath) Then
            _commandRunIISConfig = regsvcsPath
        ElseIf File.Exists(regsvcsSysnativePath) Then
            _commandRunIISConfig = regsvcsSysnativePath
        Else
            Trace("Error : IIS is not installed on this computer")
            cmdDeploy.Enabled = False
            cmdLunchIISAdmin.Enabled = False
            mode = ESetupMode.EError
        End If

        ' The error check keeps EError from being overwritten. Existing service files are what
        ' mark an update.
        If mode <> ESetupMode.EError AndAlso Directory.Exists(GetWebServicePath()) Then
            mode = ESetupMode.EUpdate
        End If

        ' Must run after the mode is settled, since the button caption and the label depend on it.
        LoadMessage()
    End Sub

    Private Sub LoadMessage()
        Me.Text = "TORVOZO - WSLoyalty setup"
        cmdDeploy.Text = CStr(IIf(mode = ESetupMode.EUpdate, "Update", "Install"))

        Select Case mode
            Case ESetupMode.ENewInstall
                lblWelcome.Text = "This will install the loyalty web service on this computer"
            Case ESetupMode.EUpdate
                lblWelcome.Text = "This will update the loyalty web service on this computer"

                ' Reads the version.txt that the last successful deploy copied into bin.
                Dim version As String = GetVersion()
                If version <> "" Then
                    lblWelcome.Text &= vbCrLf & "Current version is " & version
                End If
            Case ESetupMode.EError
                lblWelcome.Text = ""
        End Select
    End Sub

    ''' <summary>
    ''' Appends text without logging, unlike Trace.
    ''' </summary>
    Private Sub Display(ByVal msg As String)
        txtTrace.AppendText(msg & vbCrLf)
    End Sub

    Private Sub Display(ByVal format As String, ByVal ParamArray args() As Object)
        txtTrace.AppendText(String.Format(format, args) & vbCrLf)
    End Sub

    ''' <summary>
    ''' Reuses or creates the app pool and the site, adds the service application, and commits.
    ''' Returns the site's port for the shortcut. Cancelling the port prompt throws before
    ''' CommitChanges, so nothing held in serverMgr is saved, and cmdDeploy_Click reports the
    ''' failure.
    ''' </summary>
    Private Function CreateWebSiteIIS_7() As Integer
        Dim serverMgr As New Microsoft.Web.Administration.ServerManager
        ' Stays 1980 when an existing site has no bindings.
        Dim port As Integer = 1980

        Dim currentAppPool As Microsoft.Web.Administration.ApplicationPool = serverMgr.ApplicationPools(APP_POOL)

        If currentAppPool Is Nothing Then
            Trace("Create ApplicationPool: Torvozo")
            currentAppPool = serverMgr.ApplicationPools.Add(APP_POOL)
            ' Only a newly created pool gets 32-bit mode. An existing pool keeps its settings.
            currentAppPool.Enable32BitAppOnWin64 = True
        Else
            Trace("Use existing ApplicationPool: Torvozo")
        End If

        Dim currentSite As Microsoft.Web.Administration.Site = serverMgr.Sites(WEB_SITE)
        Dim wsAppPath As String

        If currentSite Is Nothing Then
            Dim portValue As String

            Do
                portValue = InputBox("Please set a port number for the loyalty website", "loyalty website creation", "1980")
                ' InputBox returns an empty string on Cancel, which aborts. For other input the
                ' loop repeats until it gets an integer from 1 to 65535: "abc" and "0" prompt
                ' again, while "8080" is accepted.
                If portValue = "" Then Throw New OperationCanceledException("Website creation cancelled")
            Loop While (Not Integer.TryParse(portValue, port) OrElse port <= 0 OrElse port > 65535)

            Trace("Create WebSite <Loyalty> on port " & port)
            ' With port 8080 the binding is "*:8080:", meaning all addresses and no host header.
            ' The site's physical path is the site root, not the service folder.
            currentSite = serverMgr.Sites.Add(WEB_SITE, "http", "*:" & port & ":", GetWebSitePath())
        Else
            ' Only the first binding's port is reported and returned.
            If currentSite.Bindings.Count > 0 Then port = currentSite.Bindings(0).EndPoint.Port
            Trace("Use existing WebSite <Loyalty> on port " & port)
        End If

        Trace("Create Application")
        ' For example, "com\torvozo\g7\LoyaltyClient" becomes "/com/torvozo/g7/LoyaltyClient".
        wsAppPath = "/" & WebServiceRelativePath.Replace("\", "/")
        ' The application serves the service folder and runs in the shared pool.
        currentSite.Applications.Add(wsAppPath, GetWebServicePath()).ApplicationPoolName = currentAppPool.Name
        Trace("Commit changes to IIS")
        serverMgr.CommitChanges()

        Return port
    End Function

    Private Sub cmdDeploy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeploy.Click
        If mode = ESetupMode.EUpdate And IsWSRunning() Then
            Trace("Error : The loyalty web service is currently running this computer. Please stop its application pool before update")
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        ' Each run starts with an empty log file and an empty text box.
        logFile.Reset()
        txtTrace.Clear()

        Try
            Trace("Start setup...")
            ' Wiping and recreating bin keeps assemblies from an older version from staying
            ' behind.
            DeleteDirectory(GetWebServiceBinPath())
            CreateDirectory(GetWebServiceBinPath())
            DeleteFile(System.IO.Path.Combine(GetWebServicePath, "PrecompiledApp.config"))

            For Each filepath As String In System.IO.Directory.GetFiles(SrcWSDir)
                Dim basename As String = System.IO.Path.GetFileName(filepath)
                ' An existing web.config is left alone, so local settings survive an update. It is
                ' copied only when missing, and all other files are overwritten.
                Dim overwrite As Boolean = Not basename.Equals("web.config", StringComparison.OrdinalIgnoreCase)

                CopyFile(filepath, GetWebServicePath() & "\" & basename, overwrite)
            Next filepath

            For Each filepath As String In System.IO.Directory.GetFiles(SrcWSBinDir)
                Dim basename As String = System.IO.Path.GetFileName(filepath)

                CopyFile(filepath, System.IO.Path.Combine(GetWebServiceBinPath(), basename), True)
            Next filepath
            ' // create installation only
            Select Case mode
                Case ESetupMode.ENewInstall
                    ' Only new installs touch IIS. Updates rely on the site and application
                    ' already being there.
                    Dim port As Integer = CreateWebSiteIIS_7()

                    Trace("Create shortcut on desktop")

                    Dim desktopPath As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "Flexible")

                    CreateDirectory(desktopPath)
                    CopyRessource("LoyaltyClient.url", desktopPath)

                    Dim reader As New System.IO.StreamReader(desktopPath & "\LoyaltyClient.url")
                    Dim content As String = reader.ReadToEnd() : reader.Close()
                    Dim writter As System.IO.StreamWriter
                    content = content.Replace("http://localhost:1980", "http://localhost:" & port)
                    writter = New StreamWriter(desktopPath & "\LoyaltyClient.url")
                    writter.Write(content)
                    writter.Close()
                Case ESetupMode.EUpdate
                    ' // no need
            End Select
            ' // final setup action
            CopyRessource("version.txt", GetWebServiceBinPath())
            Trace("Setup completed")
        Catch ex As Exception
            Trace(ex.ToString())
            Trace("Setup failed")
        Finally
            ' Runs on success and on failure, so a second deployment needs the form to be
            ' reopened.
            Me.cmdDeploy.Enabled = False
        End Try

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Moving the caret to the end and replacing the selection appends the text. Refresh repaints
    ''' the box because the UI thread stays busy for the whole deploy.
    ''' </summary>
    Private Sub Trace(ByVal msg As String)
        If traceEnabled Then
            With txtTrace
                .SelectionStart = .Text.Length
                .SelectedText = msg & vbCrLf
                .Refresh()
            End With
            logFile.Log(msg)
        End If
    End Sub

    Private Sub Trace(ByVal format As String, ByVal ParamArray params() As Object)
        Trace(String.Format(format, params))
    End Sub

    Private Sub CopyFile(ByVal sourceFileName As String, ByVal destFileName As String, ByVal overwrite As Boolean)
        Try
            ' Copies when the destination is missing or when overwriting is allowed. With
            ' overwrite False and an existing file, it skips the copy silently.
            If Not File.Exists(destFileName) Or overwrite Then
                ' File.Copy fails on a read-only target, so the flag is cleared first.
                RemoveFileReadOnlyAttribute(destFileName)
                File.Copy(sourceFileName, destFileName, overwrite)
                Trace("Copy file to " & destFileName)
            End If
        Catch ex As Exception
            ' Errors are logged and rethrown, so setup stops and reports "Setup failed".
            Trace(ex.Message)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Failures are traced and swallowed, so a file that cannot be deleted does not stop setup.
    ''' </summary>
    Private Sub DeleteFile(ByVal path As String)
        Try
            If System.IO.File.Exists(path) Then
                RemoveFileReadOnlyAttribute(path)
                System.IO.File.Delete(path)

                Trace("Delete file {0}", path)
            End If
        Catch ex As Exception
            Trace(ex.Message)
        End Try
    End Sub

    Private Sub CreateDirectory(ByVal path As String)
        Try
            If Not System.IO.Directory.Exists(path) Then
                System.IO.Directory.CreateDirectory(path)

                Trace("Create directory " & path)
            End If
        Catch ex As Exception
            Trace(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Directory.Delete without the recursive flag needs an empty folder, so files and subfolders
    ''' are removed first. If a nested delete fails, this folder stays non-empty, and its own delete
    ''' fails and is traced too.
    ''' </summary>
    Private Sub DeleteDirectory(ByVal path As String)
        Try
            If System.IO.Directory.Exists(path) Then
                For Each f As String In System.IO.Directory.GetFiles(path)
                    DeleteFile(f)
                Next
                For Each d As String In System.IO.Directory.GetDirectories(path)
                    DeleteDirectory(d)
                Next
                System.IO.Directory.Delete(path)

                Trace("Delete directory {0}", path)
            End If
        Catch ex As Exception
            Trace(ex.Message)
        End Try
    End Sub

    Private Sub RemoveFileReadOnlyAttribute(ByVal path As String)
        Try
            Dim attr As System.IO.FileAttributes = System.IO.File.GetAttributes(path)

            If (attr And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                ' Xor clears the bit here only because the check above proved it is set.
                attr = attr Xor FileAttributes.ReadOnly
                System.IO.File.SetAttributes(path, attr)
            End If
        Catch ex As Exception
            '' // file not found : do nothing
        End Try
    End Sub

    Private Function GetG7RootPath() As String
        ' When the G7ROOT variable is unset, If() falls back to the fixed default folder.
        Return If(Environment.GetEnvironmentVariable("G7ROOT"), "C:\Geski7")
    End Function

    Private Function GetWebSitePath() As String
        Return System.IO.Path.Combine(GetG7RootPath(), "WebLoyalty")
    End Function

    Private Function GetWebServicePath() As String
        Return System.IO.Path.Combine(GetWebSitePath(), WebServiceRelativePath)
    End Function

    Private Function GetWebServiceBinPath() As String
        ' The full chain is root, then WebLoyalty, then WebServiceRelativePath, then bin.
        Return System.IO.Path.Combine(GetWebServicePath(), "bin")
    End Function

    Private Function IsWSRunning() As Boolean
        Return False
    End Function

    Private Sub cmdLunchIISAdmin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLunchIISAdmin.Click
        ' The path is set at load whenever this button stays enabled. In error mode the button is
        ' disabled.
        System.Diagnostics.Process.Start(_commandRunIISConfig)
    End Sub

    Private Function GetVersion() As String
        Dim versionFile As String = System.IO.Path.Combine(GetWebServiceBinPath(), "version.txt")
        Dim version As String = ""

        ' A missing file yields "". An empty file makes ReadLine return Nothing, which VB string
        ' comparison treats as equal to "", so LoadMessage then shows no version line.
        If System.IO.File.Exists(versionFile) Then
            Dim reader As New System.IO.StreamReader(versionFile)

            version = reader.ReadLine()
            reader.Close()
        End If

        Return version
    End Function

    Private ReadOnly Property CurrentPath() As String
        Get
            ' The folder of the running setup assembly, the base for the Deploy and Ressources
            ' source folders.
            Dim info As FileInfo = New FileInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)

            Return info.Directory.FullName
        End Get
    End Property

    Private Sub CopyRessource(ByVal resname As String, ByVal destPath As String)
        ' Resources come from the Ressources subfolder and always overwrite their target.
        Dim src As String = System.IO.Path.Combine(CurrentPath, "Ressources\" & resname)
        Dim dst As String = System.IO.Path.Combine(destPath, resname)

        CopyFile(src, dst, True)
    End Sub

    Private ReadOnly Property SrcWSDir() As String
        Get
            ' Its top-level files go to the service folder and its Bin files go to the service bin
            ' folder.
            Return System.IO.Path.Combine(CurrentPath, "Deploy")
        End Get
    End Property

    Private ReadOnly Property SrcWSBinDir() As String
        Get
            Return System.IO.Path.Combine(SrcWSDir, "Bin")
        End Get
    End Property

    Private ReadOnly Property SrcBinDir() As String
        Get
            Return System.IO.Path.Combine(CurrentPath, "Bin")
        End Get
    End Property
End Class

''' <summary>
''' Appends plain text lines to a single file whose folder is ensured at construction.
''' </summary>
Public Class GLogFile
    Dim m_strFileName As String

    Public Sub New(ByVal path As String, ByVal filename As String)
        Directory.CreateDirectory(path)
        m_strFileName = System.IO.Path.Combine(path, filename)
    End Sub

    Public Sub Log(ByVal strMessage As String)
        ' AppendAllText creates the file when it is missing, so logging works right after Reset.
        File.AppendAllText(m_strFileName, strMessage & vbCrLf)
    End Sub

    Public Sub Reset()
        ' File.Delete does not fail for a missing file, and the constructor has already created
        ' the folder.
        File.Delete(m_strFileName)
    End Sub
End Class
