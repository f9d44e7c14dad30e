Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports Entities
Imports DAL
Imports LibPrintTicket
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports Newtonsoft.Json.Linq

Public Class CobradorController
    Inherits System.Web.Http.ApiController


    ''' <summary>
    ''' Returns the collector found by SearchById as 200, or 404 with a text message when the lookup
    ''' yields Nothing; the Cobrador created just before is replaced by the lookup result.
    ''' </summary>
    <HttpGet()>
    Public Function GetValue(ByVal id As String) As System.Net.Http.HttpResponseMessage
        Dim response As System.Net.Http.HttpResponseMessage = Nothing
        Try
            Dim obj As New DALCobrador
            Dim user As New Cobrador
            user = obj.SearchById(id)

            If Not user Is Nothing Then
                response = Request.CreateResponse(HttpStatusCode.OK, user)
            Else
                response = Request.CreateResponse(HttpStatusCode.NotFound, "Usuario No Encontrado.!")
            End If
            Return response

        Catch ex As Exception
            ' Any failure, including one from the DAL, becomes a 500 whose JSON body is built by
            ' Utils.getMessage and whose reason phrase is Server Error.
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
                .Content = JsonContent.instance(Utils.getMessage(ex)),
                .ReasonPhrase = "Server Error"
            })
        End Try
    End Function

End Class
