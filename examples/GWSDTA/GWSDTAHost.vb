Imports System.Net
Imports System.Threading
Imports System.Web
Imports System.Web.Hosting

''' <summary>
''' The host's part of the web service, in place of IIS: Mono's ASP.NET runs the site folder (the
''' service's ContractorService.asmx and web.config, its assemblies in Bin/) in an application
''' domain of its own (System.Web.Hosting.ApplicationHost), and an HttpListener on 127.0.0.1 hands
''' each request to it and sends its answer back.
''' </summary>
Public Class GWSDTAHost
    Inherits MarshalByRefObject

    ''' <summary>The site this program serves.</summary>
    Private Shared _site As GWSDTAHost

    ''' <summary>Serves the site on 127.0.0.1:Port until the listener is stopped.</summary>
    Public Shared Function Start(ByVal Site As String, ByVal Port As Integer) As HttpListener
        ' ApplicationHost creates this class in the site's domain, which loads it from the site's Bin.
        Dim assembly As String = GetType(GWSDTAHost).Assembly.Location
        File.Copy(assembly, Path.Combine(Site, "Bin", Path.GetFileName(assembly)), True)
        Dim host As GWSDTAHost = DirectCast(ApplicationHost.CreateApplicationHost(GetType(GWSDTAHost), "/", Site), GWSDTAHost)
        _site = host
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        listener.Start()
        Call New Thread(Sub() Serve(listener, host)) With {.IsBackground = True}.Start()
        Return listener
    End Function

    ''' <summary>
    ''' Stops serving and unloads the site's domain (its application ends), then removes what
    ''' ASP.NET made for it in the temporary folder, and that folder's &lt;user&gt;-temp-aspnet-n when empty.
    ''' </summary>
    Public Shared Sub [Stop](ByVal Listener As HttpListener)
        Listener.Stop()
        Dim folders() As String = _site.TempFolders()
        AppDomain.Unload(_site.Domain())
        For Each folder As String In folders
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Next
        If Not Directory.EnumerateFileSystemEntries(Path.GetDirectoryName(folders(1))).Any() Then Directory.Delete(Path.GetDirectoryName(folders(1)))
    End Sub

    Public Function Domain() As AppDomain
        Return AppDomain.CurrentDomain
    End Function

    ''' <summary>The site's code folder and the copies of its assemblies, which ASP.NET makes in the temporary folder.</summary>
    Public Function TempFolders() As String()
        Dim setup As AppDomainSetup = AppDomain.CurrentDomain.SetupInformation
        Return {HttpRuntime.CodegenDir, Path.Combine(setup.CachePath, setup.ApplicationName)}
    End Function

    Private Shared Sub Serve(ByVal Listener As HttpListener, ByVal Host As GWSDTAHost)
        Do While Listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = Listener.GetContext()
            Catch ex As HttpListenerException
                Return
            End Try
            Dim body As New MemoryStream
            context.Request.InputStream.CopyTo(body)
            Dim status As Integer
            Dim contentType As String = Nothing
            Dim answer() As Byte = Host.Process(context.Request.HttpMethod, context.Request.Url.AbsolutePath, context.Request.Url.Query.TrimStart("?"c),
                                               context.Request.ContentType, context.Request.Headers("SOAPAction"), body.ToArray(), status, contentType)
            context.Response.StatusCode = status
            If contentType IsNot Nothing Then context.Response.ContentType = contentType
            context.Response.OutputStream.Write(answer, 0, answer.Length)
            context.Response.Close()
        Loop
    End Sub

    ''' <summary>Runs one request through ASP.NET (in the site's domain); the answer's body, status and content type.</summary>
    Public Function Process(ByVal Verb As String, ByVal PagePath As String, ByVal Query As String, ByVal ContentType As String, ByVal SoapAction As String, ByVal Body() As Byte,
                            ByRef Status As Integer, ByRef ResponseType As String) As Byte()
        Dim request As New WorkerRequest(Verb, PagePath.TrimStart("/"c), Query, ContentType, SoapAction, Body)
        HttpRuntime.ProcessRequest(request)
        request.Done.WaitOne()
        Status = request.Status
        ResponseType = request.ResponseType
        Return request.Output.ToArray()
    End Function

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    ''' <summary>A request as the listener received it, and what ASP.NET answers.</summary>
    Private Class WorkerRequest
        Inherits SimpleWorkerRequest

        Private ReadOnly _verb, _contentType, _soapAction As String
        Private ReadOnly _body() As Byte
        Public ReadOnly Output As New MemoryStream
        Public ReadOnly Done As New ManualResetEvent(False)
        Public Status As Integer = 200
        Public ResponseType As String

        Public Sub New(ByVal Verb As String, ByVal Page As String, ByVal Query As String, ByVal ContentType As String, ByVal SoapAction As String, ByVal Body() As Byte)
            MyBase.New(Page, Query, TextWriter.Null)
            _verb = Verb
            _contentType = ContentType
            _soapAction = SoapAction
            _body = Body
        End Sub

        Public Overrides Function GetHttpVerbName() As String
            Return _verb
        End Function

        Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
            If index = HeaderContentType Then Return _contentType
            If index = HeaderContentLength Then Return _body.Length.ToString()
            Return MyBase.GetKnownRequestHeader(index)
        End Function

        Public Overrides Function GetUnknownRequestHeader(ByVal name As String) As String
            If String.Equals(name, "SOAPAction", StringComparison.OrdinalIgnoreCase) Then Return _soapAction
            Return Nothing
        End Function

        Public Overrides Function GetUnknownRequestHeaders() As String()()
            If _soapAction Is Nothing Then Return New String()() {}
            Return {New String() {"SOAPAction", _soapAction}}
        End Function

        Public Overrides Function GetPreloadedEntityBody() As Byte()
            Return _body
        End Function

        Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
            Return True
        End Function

        Public Overrides Sub SendStatus(ByVal statusCode As Integer, ByVal statusDescription As String)
            Status = statusCode
        End Sub

        Public Overrides Sub SendKnownResponseHeader(ByVal index As Integer, ByVal value As String)
            If index = HeaderContentType Then ResponseType = value
        End Sub

        Public Overrides Sub SendResponseFromMemory(ByVal data() As Byte, ByVal length As Integer)
            Output.Write(data, 0, length)
        End Sub

        Public Overrides Sub EndOfRequest()
            Done.Set()
        End Sub
    End Class
End Class
