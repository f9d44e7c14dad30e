' Serves the api/motivos/list route with the complete list of reasons from DALMotivos. It answers
' 200 with the list, 404 with a message when the data layer returns Nothing, and 500 with the
' exception text on any failure. A log file is set up from the FileLogsPath setting, and the
' Finally block closes it when it is open.
Imports System.Collections.Generic
Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports DAL
Imports Entities
Imports System.Security.Principal
Imports System.Web
Imports System.Configuration

Public Class MotivosController
    Inherits ApiController


    ' GET api/<controller>
    <HttpGetAttribute()> _
    <System.Web.Http.Route("api/motivos/list/")> _
    Public Function GetValues() As HttpResponseMessage
        ' The principal, log and timestamp are prepared before the Try, so an exception here is
        ' not converted into the 500 response.
        Dim username As String = RequestContext.Principal.Identity.Name
        Dim logFile As New LogFile(System.Configuration.ConfigurationManager.AppSettings("FileLogsPath"))
        Dim fecha As Date = Now

        ' GET Controller
        Dim response As HttpResponseMessage = Nothing

        Try
            Dim _DALMotivos As New DALMotivos
            Dim _ListMotivos As New List(Of Motivo)

            _ListMotivos = _DALMotivos.listAll()
            If Not _ListMotivos Is Nothing Then
                ' An empty but non-null list still gives 200 with an empty collection; only
                ' Nothing gives 404.
                response = Request.CreateResponse(Of List(Of Motivo))(HttpStatusCode.OK, _ListMotivos)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Clientes No Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(System.Net.HttpStatusCode.InternalServerError) With {
                 .Content = JsonContent.instance(Utils.getMessage(ex)),
                 .ReasonPhrase = "Server Error"
             })
        Finally
            ' Runs on both the success and the failure path, and closes the log only when it
            ' reports being open.
            If logFile.IsOpen = True Then
                logFile.CloseLog()
            End If
        End Try
    End Function


End Class
