' Returns every group from DALMsGrupos on a plain GET. The method carries no attribute route of
' its own. The result is 200 with the list, 404 with a message when the data layer returns
' Nothing, or 500 carrying the exception text. A log file from the FileLogsPath setting is closed
' in the Finally block if it is open.
Imports System.Net
Imports System.Collections.Generic
Imports System.Net.Http
Imports System.Web.Http
Imports System.Web.Http.Routing
Imports System.Configuration
Imports DAL
Imports Entities
Imports System.Security.Principal
Imports System.Web

Public Class MsGruposController
    Inherits ApiController




    ' GET api/<controller>
    <HttpGetAttribute()> _
    Public Function GetValues() As HttpResponseMessage
        ' GET Controller

        Dim username As String = RequestContext.Principal.Identity.Name
        ' Built before the Try, so a failure reading the setting or creating the log escapes
        ' without the 500 wrapper.
        Dim logFile As New LogFile(System.Configuration.ConfigurationManager.AppSettings("FileLogsPath"))
        Dim fecha As Date = Now

        Dim response As HttpResponseMessage = Nothing

        Try
            Dim _DALMsGrupos As New DALMsGrupos
            Dim _ListGrupos As New List(Of MsGrupos)

            _ListGrupos = _DALMsGrupos.ListAll()
            ' Only a Nothing result counts as not found; an empty list is returned with 200.
            If Not _ListGrupos Is Nothing Then
                response = Request.CreateResponse(Of List(Of MsGrupos))(HttpStatusCode.OK, _ListGrupos)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Grupos No Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            ' Utils.getMessage(ex) supplies the body text and the reason phrase is fixed as Server
            ' Error.
            Throw New HttpResponseException(New HttpResponseMessage(System.Net.HttpStatusCode.InternalServerError) With {
                 .Content = JsonContent.instance(Utils.getMessage(ex)),
                 .ReasonPhrase = "Server Error"
             })
        Finally
            If logFile.IsOpen = True Then
                logFile.CloseLog()
            End If
        End Try
    End Function


End Class
