' Serves the api/origen/list route with all origin records from DALOrigen. It answers 200 with the
' list, 404 with a message when the data layer returns Nothing, and 500 with the exception text on
' failure. The log file named by FileLogsPath is created before the Try and closed in the Finally
' block if it is open.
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


Public Class OrigenController
    Inherits ApiController


    ' GET api/<controller>
    <HttpGetAttribute()> _
    <System.Web.Http.Route("api/origen/list/")> _
    Public Function GetValues() As HttpResponseMessage
        ' GET Controller
        Dim username As String = RequestContext.Principal.Identity.Name
        ' Created outside the Try, so a failure here is not reported through the 500 response
        ' below.
        Dim logFile As New LogFile(System.Configuration.ConfigurationManager.AppSettings("FileLogsPath"))
        Dim fecha As Date = Now

        Dim response As HttpResponseMessage = Nothing

        Try
            Dim _DALMsOrigen As New DALOrigen
            Dim _ListOrigen As New List(Of Origen)

            _ListOrigen = _DALMsOrigen.listAll()
            ' Only Nothing from listAll means not found; an empty list is still returned with 200.
            If Not _ListOrigen Is Nothing Then
                response = Request.CreateResponse(Of List(Of Origen))(HttpStatusCode.OK, _ListOrigen)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Origenes No Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            ' Any exception from the data layer or from building the response becomes this 500.
            Throw New HttpResponseException(New HttpResponseMessage(System.Net.HttpStatusCode.InternalServerError) With {
                 .Content = JsonContent.instance(Utils.getMessage(ex)),
                 .ReasonPhrase = "Server Error"
             })
        Finally
            ' Runs after both the return and the throw, and closes the log only while it is open.
            If logFile.IsOpen = True Then
                logFile.CloseLog()
            End If
        End Try
    End Function

End Class
