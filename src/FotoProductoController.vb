Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports System.Web.Http.ModelBinding
Imports Entities
Imports DAL
Imports System.Web.Http.Controllers

''' <summary>
''' Controller that exposes the product photo list under a fixed route.
''' </summary>
Public Class FotoProductoController
    Inherits System.Web.Http.ApiController
    <HttpGet, Route("api/fotoproducto/list/")>
    Public Function GetValues() As HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing

        Try
            Dim dal As New DALProductoFoto()
            ' This empty list is immediately replaced by whatever listAll returns, so the check
            ' below tests the DAL result.
            Dim ListProductosFoto = New List(Of Entities.ProductoFoto)
            ListProductosFoto = dal.listAll()

            ' 404 only when listAll returns Nothing. A table with no photos still yields 200 with
            ' an empty array.
            If ListProductosFoto IsNot Nothing Then
                response = Me.Request.CreateResponse(Of List(Of Entities.ProductoFoto))(HttpStatusCode.OK, ListProductosFoto)
            Else
                response = Me.Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Productos No Encontrados.!")
            End If

            Return response
        Catch ex As Exception
            ' Create a new HttpResponseMessage object with the error detail.
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
                                                   .Content = JsonContent.instance(getMessage(ex)),
                                                   .ReasonPhrase = "Server Error"
                                               })
        End Try
    End Function
End Class
