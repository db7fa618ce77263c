' Stand-in for the IIS configuration API (Microsoft.Web.Administration.ServerManager), which needs
' IIS. It keeps only the members that GUISetupWSDTA calls. CommitChanges records the pools, sites,
' bindings and applications it was asked to create into an applicationHost.config file, under the
' system folder as IIS does: InetSrv\config\applicationHost.config (on Linux the system folder is
' empty, so the file is in the working folder). Nothing is served.

''' <summary>Opens the configuration; nothing is written before CommitChanges.</summary>
Public Class ServerManager
    Implements IDisposable

    Private ReadOnly m_doc As XDocument
    Private ReadOnly m_pools As New ApplicationPoolCollection(Me)
    Private ReadOnly m_sites As New SiteCollection(Me)

    Public Sub New()
        If File.Exists(ConfigPath) Then
            m_doc = XDocument.Load(ConfigPath)
        Else
            m_doc = New XDocument(New XElement("configuration",
                New XElement("system.applicationHost", New XElement("applicationPools"), New XElement("sites"))))
        End If
    End Sub

    ''' <summary>InetSrv\config\applicationHost.config under the system folder.</summary>
    Public Shared ReadOnly Property ConfigPath As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "InetSrv", "config", "applicationHost.config")
        End Get
    End Property

    Public ReadOnly Property ApplicationPools As ApplicationPoolCollection
        Get
            Return m_pools
        End Get
    End Property

    Public ReadOnly Property Sites As SiteCollection
        Get
            Return m_sites
        End Get
    End Property

    Friend ReadOnly Property Section(ByVal name As String) As XElement
        Get
            Return m_doc.Root.Element("system.applicationHost").Element(name)
        End Get
    End Property

    ''' <summary>Writes what was added since the configuration was opened.</summary>
    Public Sub CommitChanges()
        For Each pool As ApplicationPool In m_pools.Added
            Section("applicationPools").Add(New XElement("add",
                New XAttribute("name", pool.Name),
                New XAttribute("enable32BitAppOnWin64", pool.Enable32BitAppOnWin64.ToString().ToLowerInvariant())))
        Next
        Dim nextId As Integer = Section("sites").Elements("site").Select(Function(s) CInt(s.Attribute("id"))).DefaultIfEmpty(0).Max() + 1
        For Each site As Site In m_sites.Added
            Dim siteElement As New XElement("site", New XAttribute("name", site.Name), New XAttribute("id", nextId))
            For Each app As Application In site.Applications.Added
                Dim appElement As New XElement("application", New XAttribute("path", app.Path))
                If app.ApplicationPoolName <> "" Then appElement.Add(New XAttribute("applicationPool", app.ApplicationPoolName))
                appElement.Add(New XElement("virtualDirectory", New XAttribute("path", "/"), New XAttribute("physicalPath", app.PhysicalPath)))
                siteElement.Add(appElement)
            Next
            siteElement.Add(New XElement("bindings", New XElement("binding",
                New XAttribute("protocol", site.Protocol), New XAttribute("bindingInformation", site.BindingInformation))))
            Section("sites").Add(siteElement)
            nextId += 1
        Next
        ' Clearing Added means each new pool or site is written once. A property set on it after
        ' this commit is not saved by a later commit, unlike the real API, where the element stays
        ' live.
        m_pools.Added.Clear()
        m_sites.Added.Clear()
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(ConfigPath)))
        m_doc.Save(ConfigPath)
    End Sub

    ''' <summary>Nothing stays open between calls, so there is nothing to release.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    ''' <summary>IIS refuses a second entry with the same name.</summary>
    Friend Sub CheckNew(ByVal sectionName As String, ByVal elementName As String, ByVal name As String, ByVal added As IEnumerable(Of String))
        If Section(sectionName).Elements(elementName).Any(Function(e) String.Equals(CStr(e.Attribute("name")), name, StringComparison.OrdinalIgnoreCase)) _
            OrElse added.Contains(name, StringComparer.OrdinalIgnoreCase) Then
            ' The real API reports a duplicate with a COMException; this stub throws
            ' InvalidOperationException instead.
            Throw New InvalidOperationException("Cannot add duplicate collection entry with unique key attribute 'name' set to '" & name & "'")
        End If
    End Sub

End Class

Public Class ApplicationPoolCollection
    Private ReadOnly m_mgr As ServerManager
    ''' <summary>
    ''' Unlike the real collection, which also lists the pools already configured, this one holds
    ''' only the pools added since the last CommitChanges; the configured ones are seen only through
    ''' CheckNew's look at the file.
    ''' </summary>
    Friend ReadOnly Added As New List(Of ApplicationPool)

    Friend Sub New(ByVal mgr As ServerManager)
        m_mgr = mgr
    End Sub

    Public Function Add(ByVal name As String) As ApplicationPool
        m_mgr.CheckNew("applicationPools", "add", name, Added.Select(Function(p) p.Name))
        Dim pool As New ApplicationPool(name)
        Added.Add(pool)
        Return pool
    End Function
End Class

Public Class ApplicationPool
    Private ReadOnly m_name As String

    Friend Sub New(ByVal name As String)
        m_name = name
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return m_name
        End Get
    End Property

    Public Property Enable32BitAppOnWin64 As Boolean
End Class

Public Class SiteCollection
    Private ReadOnly m_mgr As ServerManager
    Friend ReadOnly Added As New List(Of Site)

    Friend Sub New(ByVal mgr As ServerManager)
        m_mgr = mgr
    End Sub

    ''' <summary>A new site gets its root application "/" on the physical path.</summary>
    Public Function Add(ByVal name As String, ByVal bindingProtocol As String, ByVal bindingInformation As String, ByVal physicalPath As String) As Site
        m_mgr.CheckNew("sites", "site", name, Added.Select(Function(s) s.Name))
        Dim site As New Site(name, bindingProtocol, bindingInformation)
        site.Applications.Add("/", physicalPath)
        Added.Add(site)
        Return site
    End Function
End Class

Public Class Site
    Friend ReadOnly Name As String
    Friend ReadOnly Protocol As String
    Friend ReadOnly BindingInformation As String
    Private ReadOnly m_apps As New ApplicationCollection()

    Friend Sub New(ByVal name As String, ByVal protocol As String, ByVal bindingInformation As String)
        Me.Name = name
        Me.Protocol = protocol
        Me.BindingInformation = bindingInformation
    End Sub

    Public ReadOnly Property Applications As ApplicationCollection
        Get
            Return m_apps
        End Get
    End Property
End Class

Public Class ApplicationCollection
    Friend ReadOnly Added As New List(Of Application)

    Public Function Add(ByVal path As String, ByVal physicalPath As String) As Application
        Dim app As New Application(path, physicalPath)
        Added.Add(app)
        Return app
    End Function
End Class

Public Class Application
    Friend ReadOnly Path As String
    Friend ReadOnly PhysicalPath As String

    Friend Sub New(ByVal path As String, ByVal physicalPath As String)
        Me.Path = path
        Me.PhysicalPath = physicalPath
    End Sub

    Public Property ApplicationPoolName As String
End Class
