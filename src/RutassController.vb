' Serves the api/rutas/list route with every route record from DALRutas. It answers 200 with the
' list, 404 with a message when Nothing comes back, and 500 with the exception text on failure. A
' log file from the FileLogsPath setting is closed in the Finally block if it is open.
Imports System.Collections.Generic
Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports DAL
Imports Entities
Imports System.Security.Principal
Imports System.Web
Imports System.Configuration

Public Class RutassController
    Inherits ApiController


    ' GET api/<controller>
    <HttpGetAttribute()> _
    <System.Web.Http.Route("api/rutas/list/")> _
    Public Function GetValues() As HttpResponseMessage
        ' Runs outside the Try, so an exception from the principal or the log constructor bypasses
        ' the 500 handler.
        Dim username As String = RequestContext.Principal.Identity.Name
        Dim logFile As New LogFile(System.Configuration.ConfigurationManager.AppSettings("FileLogsPath"))
        Dim fecha As Date = Now

        ' GET Controller
        Dim response As HttpResponseMessage = Nothing

        Try
            Dim _DALRutas As New DALRutas
            Dim _ListRutas As New List(Of Ruta)

            _ListRutas = _DALRutas.listAll()
            ' An empty list still counts as found and is sent with 200.
            If Not _ListRutas Is Nothing Then
                response = Request.CreateResponse(Of List(Of Ruta))(HttpStatusCode.OK, _ListRutas)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Rutas No Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(System.Net.HttpStatusCode.InternalServerError) With {
                 .Content = JsonContent.instance(Utils.getMessage(ex)),
                 .ReasonPhrase = "Server Error"
             })
        Finally
            ' The Finally block runs whether the method returns or throws, and closes the log only
            ' while it reports being open.
            If logFile.IsOpen = True Then
                logFile.CloseLog()
            End If
        End Try
    End Function

End Class
