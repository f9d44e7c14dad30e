Imports DAL
Imports Entities
Imports System.Web.Http
Imports System.Net
Imports System.Net.Http
Public Class QuasadexPagosController
    Inherits ApiController
    <HttpGet()>
    Function GetValues(ByVal id As String) As System.Net.Http.HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Try
            Dim daoCobrador As New DALCobrador
            ' The collector found by this same id supplies idGestion and idSucursal. Together with
            ' the id, these narrow the payments returned.
            Dim MiCobrador As Cobrador = daoCobrador.SearchByIdCobrador(id)
            Dim dao As New DAL.DALQuasadexPagos
            Dim list As New List(Of QuasadexPagos)
            list = dao.ListQuasadexPagos(id, MiCobrador.idGestion, MiCobrador.idSucursal)
            ' Only a Nothing result gives a 404; an empty list is returned as a 200.
            If list IsNot Nothing Then
                response = Request.CreateResponse(HttpStatusCode.OK, list)
            Else
                response = Request.CreateResponse(HttpStatusCode.NotFound, "Pagos No Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            ' Any exception becomes a 500, including one from the collector lookup or from reading
            ' its fields.
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        End Try
    End Function
End Class
