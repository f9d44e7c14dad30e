Imports DAL
Imports Entities
Imports System.Web.Http
Imports System.Net
Imports System.Net.Http
Imports System.Configuration
''' <summary>
''' Serves a GET that passes the route id straight to searchByNit and returns the matching sales
''' client as the response body.
''' </summary>
Public Class ClienteVentaController
    Inherits ApiController
    <HttpGet()>
    Function GetValue(ByVal id As String) As System.Net.Http.HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Dim login As String = RequestContext.Principal.Identity.Name
        Dim log As LogFile = New LogFile(ConfigurationManager.AppSettings("FileLogsPath"))
        Dim TimeInitRequest As Date = Now
        Try
            Dim dao As New DAL.DALCLienteVenta
            Dim dto As New ClienteVenta
            dto = dao.searchByNit(id)
            ' A Nothing result becomes a 404 with a Spanish message instead of an error. Any
            ' exception thrown during the lookup becomes a 500 whose body comes from
            ' Utils.getMessage.
            If dto IsNot Nothing Then
                response = Request.CreateResponse(HttpStatusCode.OK, dto)
            Else
                response = Request.CreateResponse(HttpStatusCode.NotFound, "Cliente No Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        Finally
            ' The log is closed only when it reports being open. This runs whether the lookup
            ' returned or threw.
            If log.IsOpen Then log.CloseLog()
        End Try
    End Function

End Class
