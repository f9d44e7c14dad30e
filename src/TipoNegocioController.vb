' Serves the api/tiponegocio/list route with all business types from DALTipoNegocio. It returns
' 200 with the list, 404 with a message when the data layer returns Nothing, and 500 with the text
' from Utils.getMessage on any exception. The log file named by the FileLogsPath setting is closed
' in the Finally block when it is open.
Imports System.Collections.Generic
Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports DAL
Imports Entities
Imports System.Security.Principal
Imports System.Web
Imports System.Configuration

Public Class TipoNegocioController
    Inherits ApiController

    ' GET api/<controller>
    <HttpGetAttribute()> _
    <System.Web.Http.Route("api/tiponegocio/list/")> _
    Public Function GetValues() As HttpResponseMessage
        ' These setup steps sit before the Try, so their exceptions are not wrapped in the 500
        ' response.
        Dim username As String = RequestContext.Principal.Identity.Name
        Dim logFile As New LogFile(System.Configuration.ConfigurationManager.AppSettings("FileLogsPath"))
        Dim fecha As Date = Now

        ' GET Controller
        Dim response As HttpResponseMessage = Nothing

        Try
            Dim _DALTipoNegocio As New DALTipoNegocio
            Dim _ListTipoNegocio As New List(Of TipoNegocio)

            _ListTipoNegocio = _DALTipoNegocio.listAll()
            ' Nothing is the only not-found case; an empty collection is returned with 200.
            If Not _ListTipoNegocio Is Nothing Then
                response = Request.CreateResponse(Of List(Of TipoNegocio))(HttpStatusCode.OK, _ListTipoNegocio)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Negocios No Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            ' Covers errors from the data layer as well as from building the 200 or 404 response.
            Throw New HttpResponseException(New HttpResponseMessage(System.Net.HttpStatusCode.InternalServerError) With {
                 .Content = JsonContent.instance(Utils.getMessage(ex)),
                 .ReasonPhrase = "Server Error"
             })
        Finally
            ' Runs on both the success and the failure path, and checks IsOpen before closing.
            If logFile.IsOpen = True Then
                logFile.CloseLog()
            End If
        End Try
    End Function

End Class
