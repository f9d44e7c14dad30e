Imports System.Collections.Generic
Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports DAL
Imports Entities

''' <summary>
''' Serves one GET endpoint that returns every note type from DALTipoNota.ListAll. It answers 404
''' only when the list is Nothing, and any exception becomes a thrown 500.
''' </summary>
Public Class TipoNotaController
    Inherits ApiController

    ' GET api/<controller>
    <HttpGetAttribute()> _
    <System.Web.Http.Route("api/tiponota/list/")> _
    Public Function GetValues() As HttpResponseMessage
        ' GET Controller
        Dim response As HttpResponseMessage = Nothing

        Try
            Dim _DALTipoNota As New DALTipoNota
            Dim _ListTipoNota As New List(Of TipoNota)

            _ListTipoNota = _DALTipoNota.ListAll()
            ' Only Nothing gives 404 with a text body. An empty list of note types is still
            ' returned as 200 with [].
            If Not _ListTipoNota Is Nothing Then
                ' Web API content negotiation serializes the list into the response body.
                response = Request.CreateResponse(Of List(Of TipoNota))(HttpStatusCode.OK, _ListTipoNota)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Tipo Nota No Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            ' Any failure in the data layer becomes a 500 whose body is built from the exception
            ' by Utils.getMessage.
            Throw New HttpResponseException(New HttpResponseMessage(System.Net.HttpStatusCode.InternalServerError) With {
                 .Content = JsonContent.instance(Utils.getMessage(ex)),
                 .ReasonPhrase = "Server Error"
             })
        End Try
    End Function


End Class
