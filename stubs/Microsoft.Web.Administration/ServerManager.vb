' Stand-in for IIS's Microsoft.Web.Administration, which does not exist on this machine.
' It keeps application pools, sites, their bindings and applications in one XML file,
' %systemroot%\System32\inetsrv\config\applicationHost.config: a new ServerManager reads it
' and CommitChanges writes it back. Only the members that GUISetupLoyalty calls are here.
Imports System.IO

''' <summary>An entry of the configuration file.</summary>
Public MustInherit Class ConfigurationElement
    Protected ReadOnly m_Element As XElement

    Protected Sub New(ByVal element As XElement)
        m_Element = element
    End Sub

    ''' <summary>The child entry whose attribute has the value, ignoring case; Nothing when none.</summary>
    Protected Function FindChild(ByVal childName As String, ByVal attribute As String, ByVal value As String) As XElement
        Return m_Element.Elements(childName).FirstOrDefault(Function(e) String.Equals(CStr(e.Attribute(attribute)), value, StringComparison.OrdinalIgnoreCase))
    End Function
End Class

Public Class ServerManager
    Private ReadOnly m_Document As XDocument

    Public Sub New()
        If File.Exists(ConfigFile) Then
            m_Document = XDocument.Load(ConfigFile)
        Else
            m_Document = New XDocument(New XElement("configuration", New XElement("applicationPools"), New XElement("sites")))
        End If
    End Sub

    Public Shared ReadOnly Property ConfigFile() As String
        Get
            Return Path.Combine(Path.Combine(Environment.GetEnvironmentVariable("systemroot"), "System32"), Path.Combine("inetsrv", Path.Combine("config", "applicationHost.config")))
        End Get
    End Property

    Public ReadOnly Property ApplicationPools() As ApplicationPoolCollection
        Get
            Return New ApplicationPoolCollection(m_Document.Root.Element("applicationPools"))
        End Get
    End Property

    Public ReadOnly Property Sites() As SiteCollection
        Get
            Return New SiteCollection(m_Document.Root.Element("sites"))
        End Get
    End Property

    Public Sub CommitChanges()
        Directory.CreateDirectory(Path.GetDirectoryName(ConfigFile))
        m_Document.Save(ConfigFile)
    End Sub
End Class

Public Class ApplicationPoolCollection
    Inherits ConfigurationElement

    Friend Sub New(ByVal element As XElement)
        MyBase.New(element)
    End Sub

    Default Public ReadOnly Property Item(ByVal name As String) As ApplicationPool
        Get
            Dim pool As XElement = FindChild("add", "name", name)
            Return If(pool Is Nothing, Nothing, New ApplicationPool(pool))
        End Get
    End Property

    Public Function Add(ByVal name As String) As ApplicationPool
        If Item(name) IsNot Nothing Then Throw New InvalidOperationException("Cannot add duplicate application pool " & name)
        Dim pool As New XElement("add", New XAttribute("name", name))
        m_Element.Add(pool)
        Return New ApplicationPool(pool)
    End Function
End Class

Public Class ApplicationPool
    Inherits ConfigurationElement

    Friend Sub New(ByVal element As XElement)
        MyBase.New(element)
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return CStr(m_Element.Attribute("name"))
        End Get
    End Property

    Public Property Enable32BitAppOnWin64() As Boolean
        Get
            Return CBool(If(CStr(m_Element.Attribute("enable32BitAppOnWin64")), "false"))
        End Get
        Set(ByVal value As Boolean)
            m_Element.SetAttributeValue("enable32BitAppOnWin64", value.ToString().ToLowerInvariant())
        End Set
    End Property
End Class

Public Class SiteCollection
    Inherits ConfigurationElement

    Friend Sub New(ByVal element As XElement)
        MyBase.New(element)
    End Sub

    Default Public ReadOnly Property Item(ByVal name As String) As Site
        Get
            Dim site As XElement = FindChild("site", "name", name)
            Return If(site Is Nothing, Nothing, New Site(site))
        End Get
    End Property

    ''' <summary>Adds a site with one binding and its root application on physicalPath.</summary>
    Public Function Add(ByVal name As String, ByVal bindingProtocol As String, ByVal bindingInformation As String, ByVal physicalPath As String) As Site
        If Item(name) IsNot Nothing Then Throw New InvalidOperationException("Cannot add duplicate site " & name)
        Dim site As New XElement("site", New XAttribute("name", name), New XAttribute("id", m_Element.Elements("site").Count() + 1),
            New XElement("bindings", New XElement("binding", New XAttribute("protocol", bindingProtocol), New XAttribute("bindingInformation", bindingInformation))))
        m_Element.Add(site)
        Dim result As New Site(site)
        result.Applications.Add("/", physicalPath)
        Return result
    End Function
End Class

Public Class Site
    Inherits ConfigurationElement

    Friend Sub New(ByVal element As XElement)
        MyBase.New(element)
    End Sub

    Public ReadOnly Property Bindings() As BindingCollection
        Get
            Return New BindingCollection(m_Element.Element("bindings"))
        End Get
    End Property

    Public ReadOnly Property Applications() As ApplicationCollection
        Get
            Return New ApplicationCollection(m_Element)
        End Get
    End Property
End Class

Public Class BindingCollection
    Private ReadOnly m_Bindings As List(Of XElement)

    Friend Sub New(ByVal element As XElement)
        m_Bindings = element.Elements("binding").ToList()
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return m_Bindings.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As Binding
        Get
            Return New Binding(CStr(m_Bindings(index).Attribute("bindingInformation")))
        End Get
    End Property
End Class

Public Class Binding
    Private ReadOnly m_BindingInformation As String

    Friend Sub New(ByVal bindingInformation As String)
        m_BindingInformation = bindingInformation
    End Sub

    ''' <summary>"address:port:host" read as an end point; "*" is every address.</summary>
    Public ReadOnly Property EndPoint() As System.Net.IPEndPoint
        Get
            Dim parts() As String = m_BindingInformation.Split(":"c)
            Dim address As System.Net.IPAddress = If(parts(0) = "*" OrElse parts(0) = "", System.Net.IPAddress.Any, System.Net.IPAddress.Parse(parts(0)))
            Return New System.Net.IPEndPoint(address, Integer.Parse(parts(1)))
        End Get
    End Property
End Class

Public Class ApplicationCollection
    Inherits ConfigurationElement

    Friend Sub New(ByVal site As XElement)
        MyBase.New(site)
    End Sub

    Public Function Add(ByVal path As String, ByVal physicalPath As String) As Application
        If FindChild("application", "path", path) IsNot Nothing Then
            Throw New InvalidOperationException("Cannot add duplicate application " & path)
        End If
        ' The physical path is kept here as an attribute of the application element itself,
        ' whereas in the applicationHost.config that IIS writes it sits on a virtualDirectory
        ' child of the application whose path is "/".
        Dim app As New XElement("application", New XAttribute("path", path), New XAttribute("physicalPath", physicalPath))
        m_Element.Add(app)
        Return New Application(app)
    End Function
End Class

Public Class Application
    Inherits ConfigurationElement

    Friend Sub New(ByVal element As XElement)
        MyBase.New(element)
    End Sub

    Public Property ApplicationPoolName() As String
        Get
            Return CStr(m_Element.Attribute("applicationPool"))
        End Get
        Set(ByVal value As String)
            m_Element.SetAttributeValue("applicationPool", value)
        End Set
    End Property
End Class
