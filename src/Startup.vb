Imports System.IO
Imports System.Net.Http
Imports System.Security.Principal
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Web.Http
Imports System.Web.Http.Description
Imports Owin

Public Class Startup
    ''' <summary>
    ''' WebApp.Start in Program calls this; it builds its configuration through Register, so the
    ''' host and ApiTest configure the API the same way.
    ''' </summary>
    Public Sub Configuration(app As IAppBuilder)
        Dim config As New HttpConfiguration
        Register(config)
        app.UseWebApi(config)
    End Sub

    ' The configuration that the host and the tests share.
    Public Shared Sub Register(config As HttpConfiguration)
        ' log4net reads its settings from the application configuration file here, before any
        ' request is served.
        log4net.Config.XmlConfigurator.Configure()
        ' Attribute routes are mapped first; the api/{controller}/{id} route takes what they do
        ' not match, and id may be left out.
        config.MapHttpAttributeRoutes()
        config.Routes.MapHttpRoute("DefaultApi", "api/{controller}/{id}", New With {.id = RouteParameter.Optional})
        ' The help page reads member documentation from PelroTec.xml in the application's base
        ' folder.
        Dim documentation = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PelroTec.xml")
        config.Services.Replace(GetType(IDocumentationProvider), New Areas.HelpPage.XmlDocumentationProvider(documentation))
        ' Runs ahead of every controller, so each request reaches them with a principal.
        config.MessageHandlers.Add(New AnonymousPrincipalHandler)
        ' Builds routes and services now, so errors in attribute routes surface at start-up rather
        ' than on the first request.
        config.EnsureInitialized()
    End Sub

    ' A self-hosted request without a signed-in user gets an anonymous principal, as under IIS, so
    ' that the controllers can read RequestContext.Principal.Identity.Name.
    Private Class AnonymousPrincipalHandler
        Inherits DelegatingHandler

        Protected Overrides Function SendAsync(request As HttpRequestMessage, cancellationToken As CancellationToken) As Task(Of HttpResponseMessage)
            Dim context = request.GetRequestContext()
            ' An empty name gives an unauthenticated identity with no roles; a principal that is
            ' already set is kept as it is.
            If context.Principal Is Nothing Then context.Principal = New GenericPrincipal(New GenericIdentity(""), New String() {})
            Return MyBase.SendAsync(request, cancellationToken)
        End Function
    End Class
End Class
