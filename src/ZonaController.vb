' Serves the api/zonas/list route with every zone from DALZona. The answer is 200 with the list,
' 404 with a message when the data layer returns Nothing, or 500 carrying the exception text. A
' log file built from the FileLogsPath setting is closed in the Finally block if it is open.
Imports System.Collections.Generic
Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports DAL
Imports Entities
Imports System.Security.Principal
Imports System.Web
Imports System.Configuration

Public Class ZonaController
    Inherits ApiController

    ' GET api/<controller>
    <HttpGetAttribute()> _
    <System.Web.Http.Route("api/zonas/list/")> _
    Public Function GetValues() As HttpResponseMessage
        ' Evaluated before the Try, so an exception here propagates without the 500 wrapper.
        Dim username As String = RequestContext.Principal.Identity.Name
        Dim logFile As New LogFile(System.Configuration.ConfigurationManager.AppSettings("FileLogsPath"))
        Dim fecha As Date = Now

        ' GET Controller
        Dim response As HttpResponseMessage = Nothing

        Try
            Dim _DALZonas As New DALZona
            Dim _ListZonas As New List(Of Zona)

            _ListZonas = _DALZonas.listAll()
            ' Only a Nothing result leads to 404; an empty list is still a 200.
            If Not _ListZonas Is Nothing Then
                response = Request.CreateResponse(Of List(Of Zona))(HttpStatusCode.OK, _ListZonas)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Zonas No Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            ' The exception text goes into the response body through Utils.getMessage, with the
            ' fixed reason phrase Server Error.
            Throw New HttpResponseException(New HttpResponseMessage(System.Net.HttpStatusCode.InternalServerError) With {
                 .Content = JsonContent.instance(Utils.getMessage(ex)),
                 .ReasonPhrase = "Server Error"
             })
        Finally
            ' Closes the log on every exit path, but only when it is open.
            If logFile.IsOpen = True Then
                logFile.CloseLog()
            End If
        End Try
    End Function

End Class
