' Serves a report of what is available for one warehouse, whose identifier comes from the last
' route segment. The answer is 200 with the rows, 404 with a message when the data layer returns
' Nothing, or 500 with the exception text.
Imports System.Collections.Generic
Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports DAL
Imports Entities

Public Class ReporteDisponibleController
    Inherits ApiController

    ' GET api/<controller>
    <HttpGetAttribute()> _
    <System.Web.Http.Route("api/reportedisponible/list/{IdAlmacen}")> _
    Public Function GetValues(ByVal IdAlmacen As String) As HttpResponseMessage
        ' GET Controller
        Dim response As HttpResponseMessage = Nothing

        Try
            Dim _DALReporteDisponible As New DALReporteDisponible
            Dim _ListTipoNegocio As New List(Of ReporteDisponible)

            ' IdAlmacen reaches the data layer as the raw route string; this method neither
            ' converts nor validates it.
            _ListTipoNegocio = _DALReporteDisponible.listAll(IdAlmacen)
            If Not _ListTipoNegocio Is Nothing Then
                response = Request.CreateResponse(Of List(Of ReporteDisponible))(HttpStatusCode.OK, _ListTipoNegocio)
            Else
                ' Only Nothing from listAll gives 404; an empty list gives 200 with no rows.
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Reporte No Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            ' A failure inside listAll, for example with an identifier the data layer cannot
            ' handle, surfaces as this 500.
            Throw New HttpResponseException(New HttpResponseMessage(System.Net.HttpStatusCode.InternalServerError) With {
                 .Content = JsonContent.instance(Utils.getMessage(ex)),
                 .ReasonPhrase = "Server Error"
             })
        End Try
    End Function

End Class
