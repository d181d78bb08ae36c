Imports GUISetupLoyalty

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>frmWelcome's jobs, each on a fresh root folder (G7ROOT) and Windows folder (systemroot).</summary>
Public Class GUISetupLoyaltyTests
    ''' <summary>
    ''' Each test gets its own temporary root, since xUnit builds a new instance of the class for
    ''' every test.
    ''' </summary>
    Private ReadOnly m_Root As String = Path.Combine(Path.GetTempPath(), "g7test-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' These environment variables are process-wide, which is why the assembly turns off parallel
    ''' test runs: two tests at once would overwrite each other's roots.
    ''' </summary>
    Public Sub New()
        Environment.SetEnvironmentVariable("G7ROOT", m_Root)
        Environment.SetEnvironmentVariable("systemroot", Path.Combine(m_Root, "Windows"))
        ' Moves the desktop folder into the root, so the shortcut the install writes can be read
        ' back under m_Root\Desktop.
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", Path.Combine(m_Root, "Desktop"))
        ' The IIS Manager the load check looks for: a script that leaves a mark when started.
        Directory.CreateDirectory(IISManagerFolder)
        ' A shell script, so its lines end in a bare LF; when run, it creates the "started" file
        ' the admin test polls for.
        File.WriteAllText(Path.Combine(IISManagerFolder, "InetMgr.exe"), "#!/bin/sh" & vbLf & "touch """ & Path.Combine(m_Root, "started") & """" & vbLf)
        ' The script must be executable before any form looks for it, so the test waits for chmod
        ' to finish.
        Process.Start("chmod", "+x """ & Path.Combine(IISManagerFolder, "InetMgr.exe") & """").WaitForExit()
    End Sub

    ''' <summary>
    ''' Deleting this folder is how a test makes the form see IIS as missing.
    ''' </summary>
    Private ReadOnly Property IISManagerFolder() As String
        Get
            Return Path.Combine(m_Root, "Windows", "Sysnative", "InetSrv")
        End Get
    End Property

    ''' <summary>
    ''' Install target of the client; a bin\version.txt inside it turns the form into an update.
    ''' </summary>
    Private ReadOnly Property ServicePath() As String
        Get
            Return Path.Combine(m_Root, "WebLoyalty", "com", "torvozo", "g7", "LoyaltyClient")
        End Get
    End Property

    ''' <summary>
    ''' Shown modelessly so a test can click its buttons straight away; every test closes or quits
    ''' the form it opens.
    ''' </summary>
    Private Function OpenForm() As frmWelcome
        Dim form As New frmWelcome()
        form.Show()
        Return form
    End Function

    ''' <summary>Clicks Deploy, answering each port prompt in turn with the given texts.</summary>
    Private Shared Function Deploy(ByVal form As frmWelcome, ByVal ParamArray answers() As String) As Integer
        ' The result counts every modal dialog the click opened; dialogs past the given answers
        ' are only accepted or closed, so 0 means no port prompt appeared.
        Return TestRoot.AnsweringDialogs(Sub() form.cmdDeploy.PerformClick(), answers)
    End Function

    ''' <summary>
    ''' The file is absent until something creates an IIS pool or site under the root.
    ''' </summary>
    Private Function IISConfig() As XDocument
        Return XDocument.Load(Path.Combine(m_Root, "Windows", "System32", "inetsrv", "config", "applicationHost.config"))
    End Function

    <Fact>
    Public Sub OpenShowsInstallThenUpdateWithVersion()
        Dim form As frmWelcome = OpenForm()
        Assert.Equal("Install", form.cmdDeploy.Text)
        Assert.StartsWith("This will install", form.lblWelcome.Text)
        form.Close()

        Directory.CreateDirectory(Path.Combine(ServicePath, "bin"))
        ' The label must end with the bare version, so the trailing CRLF written here must not
        ' show in it.
        File.WriteAllText(Path.Combine(ServicePath, "bin", "version.txt"), "7.2.1" & vbCrLf)
        form = OpenForm()
        Assert.Equal("Update", form.cmdDeploy.Text)
        Assert.EndsWith("Current version is 7.2.1", form.lblWelcome.Text)
        form.Close()
    End Sub

    <Fact>
    Public Sub InstallCopiesFilesCreatesSiteAndShortcut()
        ' A fresh root has no version file, so this is an install. Three prompts are counted:
        ' "abc" is not a number, 70000 is above the top TCP port of 65535, and 8081 is accepted.
        Dim form As frmWelcome = OpenForm()
        ' A non-numeric answer and a port out of range are asked again.
        Assert.Equal(3, Deploy(form, "abc", "70000", "8081"))

        Assert.True(File.Exists(Path.Combine(ServicePath, "web.config")))
        Assert.True(File.Exists(Path.Combine(ServicePath, "bin", "README.txt")))
        Assert.Equal("1.0.0", File.ReadAllLines(Path.Combine(ServicePath, "bin", "version.txt"))(0))
        Dim config As XDocument = IISConfig()
        ' A freshly created pool is the only "add" entry, and it gets 32-bit mode.
        Assert.Equal("true", config.Descendants("add").Single().Attribute("enable32BitAppOnWin64").Value)
        Dim site As XElement = config.Descendants("site").Single()
        Assert.Equal("Loyalty", site.Attribute("name").Value)
        Assert.Equal("*:8081:", site.Descendants("binding").Single().Attribute("bindingInformation").Value)
        Dim app As XElement = site.Elements("application").Single(Function(a) a.Attribute("path").Value = "/com/torvozo/g7/LoyaltyClient")
        Assert.Equal("Torvozo", app.Attribute("applicationPool").Value)
        Assert.Contains("http://localhost:8081/", File.ReadAllText(Path.Combine(m_Root, "Desktop", "Flexible", "LoyaltyClient.url")))
        Dim log As String = File.ReadAllText(Path.Combine(m_Root, "Log", "GUISetupLoyalty.log"))
        Assert.Contains("Create WebSite <Loyalty> on port 8081", log)
        ' "Setup completed" must be the last line of the log.
        Assert.EndsWith("Setup completed" & vbCrLf, log)
        ' After a successful install, Deploy is left disabled.
        Assert.False(form.cmdDeploy.Enabled)
        form.Close()
    End Sub

    <Fact>
    Public Sub CancelAtThePortStopsTheInstall()
        Dim form As frmWelcome = OpenForm()
        ' An empty answer counts as one prompt and ends the install: no IIS config is written, and
        ' the log ends in failure.
        Assert.Equal(1, Deploy(form, ""))
        Assert.False(File.Exists(Path.Combine(m_Root, "Windows", "System32", "inetsrv", "config", "applicationHost.config")))
        Assert.EndsWith("Setup failed" & vbCrLf, File.ReadAllText(Path.Combine(m_Root, "Log", "GUISetupLoyalty.log")))
        form.Close()
    End Sub

    <Fact>
    Public Sub InstallReusesExistingPoolAndSiteWithTheirPort()
        ' Pre-creates the pool and the site on port 8090 in the root's IIS config, so the deploy
        ' asks no port.
        Dim manager As New Microsoft.Web.Administration.ServerManager()
        manager.ApplicationPools.Add("Torvozo")
        manager.Sites.Add("Loyalty", "http", "*:8090:", Path.Combine(m_Root, "WebLoyalty"))
        manager.CommitChanges()

        Dim form As frmWelcome = OpenForm()
        Assert.Equal(0, Deploy(form))

        Assert.Contains("Use existing WebSite <Loyalty> on port 8090", form.txtTrace.Text)
        ' The absent 32-bit attribute shows the existing pool was reused, not rebuilt.
        Assert.Null(IISConfig().Descendants("add").Single().Attribute("enable32BitAppOnWin64"))
        Assert.Contains("http://localhost:8090/", File.ReadAllText(Path.Combine(m_Root, "Desktop", "Flexible", "LoyaltyClient.url")))
        Assert.Contains("Setup completed", form.txtTrace.Text)
        form.Close()
    End Sub

    <Fact>
    Public Sub UpdateRecopiesFilesKeepsWebConfigAndLeavesIIS()
        ' An update must keep the edited web.config, clear stale bin files such as old.dll,
        ' replace version.txt, ask nothing and leave IIS untouched.
        Directory.CreateDirectory(Path.Combine(ServicePath, "bin"))
        File.WriteAllText(Path.Combine(ServicePath, "web.config"), "edited")
        File.WriteAllText(Path.Combine(ServicePath, "bin", "old.dll"), "")
        File.WriteAllText(Path.Combine(ServicePath, "bin", "version.txt"), "0.9")

        Dim form As frmWelcome = OpenForm()
        Assert.Equal(0, Deploy(form))

        Assert.Equal("edited", File.ReadAllText(Path.Combine(ServicePath, "web.config")))
        Assert.False(File.Exists(Path.Combine(ServicePath, "bin", "old.dll")))
        Assert.Equal("1.0.0", File.ReadAllLines(Path.Combine(ServicePath, "bin", "version.txt"))(0))
        Assert.False(File.Exists(Path.Combine(m_Root, "Windows", "System32", "inetsrv", "config", "applicationHost.config")))
        Assert.Contains("Setup completed", form.txtTrace.Text)
        form.Close()
    End Sub

    <Fact>
    Public Sub AdminIISStartsTheIISManager()
        Dim form As frmWelcome = OpenForm()
        form.cmdLunchIISAdmin.PerformClick()
        Dim waited As Integer = 0
        ' The script runs in another process, so the test polls for its mark: up to 100 waits of
        ' 100 ms, about 10 seconds.
        Do While Not File.Exists(Path.Combine(m_Root, "started")) AndAlso waited < 100
            Threading.Thread.Sleep(100)
            waited += 1
        Loop
        Assert.True(File.Exists(Path.Combine(m_Root, "started")))
        form.Close()
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindow()
        Dim form As frmWelcome = OpenForm()
        form.cmdQuit.PerformClick()
        ' Closing a modeless form disposes it, so IsDisposed shows Quit closed the window.
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub WithoutIISManagerDeployAndAdminAreDisabled()
        ' With no IIS manager, the welcome label stays empty and both Deploy and the IIS admin
        ' button are disabled.
        Directory.Delete(IISManagerFolder, True)
        Directory.CreateDirectory(ServicePath)
        Dim form As frmWelcome = OpenForm()
        Assert.Contains("Error : IIS is not installed on this computer", form.txtTrace.Text)
        Assert.Equal("", form.lblWelcome.Text)
        Assert.False(form.cmdDeploy.Enabled)
        Assert.False(form.cmdLunchIISAdmin.Enabled)
        form.Close()
    End Sub
End Class
