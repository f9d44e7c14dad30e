' Returns all general mobile parameters from DALParametrosGeneralesMovil on a plain GET. The
' answer is 200 with the list, or 200 with a message string when the data layer returns Nothing. A
' failure answers 500 with the exception text.
Imports System.Net
Imports System.Net.Http
Imports System.Collections.Generic
Imports System.Web.Http
Imports DAL
Imports Entities

Public Class ParametrosGeneralesMovilController
    Inherits System.Web.Http.ApiController

    ' GET api/<controller>
    <HttpGetAttribute()> _
    Public Function GetValues() As HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Try
            Dim _DALParametrosGeneralesMovil As New DALParametrosGeneralesMovil
            Dim _ListParametrosGeneralesMovil As New List(Of ParametrosGeneralesMovil)
            _ListParametrosGeneralesMovil = _DALParametrosGeneralesMovil.ListAll()
            ' An empty list is not treated specially and is returned as an empty collection.
            If Not _ListParametrosGeneralesMovil Is Nothing Then
                response = Request.CreateResponse(Of List(Of ParametrosGeneralesMovil))(HttpStatusCode.OK, _ListParametrosGeneralesMovil)
            Else
                ' Not-found is signalled only by the string body, because the status is still 200.
                response = Request.CreateResponse(Of String)(HttpStatusCode.OK, "Parametros Generales No Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            ' Every exception from the data layer, or from building the response, ends here.
            Throw New HttpResponseException(New HttpResponseMessage(System.Net.HttpStatusCode.InternalServerError) With {
                 .Content = JsonContent.instance(Utils.getMessage(ex)),
                 .ReasonPhrase = "Server Error"
             })
        End Try
    End Function


End Class
