Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports System.Web.Http.ModelBinding
Imports Entities
Imports DAL
Imports System.Web.Http.Controllers
Imports log4net
''' <summary>
''' Returns the full customer schedule list under a fixed route.
''' </summary>
Public Class ProgramacionClienteController
    Inherits System.Web.Http.ApiController
    <HttpGet, Route("api/programacioncliente/list")>
    Public Function GetValues() As HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Try
            Dim dalProgramacion = New DALProgramacionCliente()
            Dim dalProgramacionCliente As DALProgramacionCliente = New DALProgramacionCliente()
            Dim ListProgramacionCliente = New List(Of Entities.ProgramacionCliente)
            ' The list created above is replaced by ListAll's result. Nothing is filtered or
            ' paged, so every row returned is sent in one response.
            ListProgramacionCliente = dalProgramacionCliente.ListAll()
            ' 404 only when ListAll returns Nothing. An empty list returns 200 with an empty
            ' array, and an exception becomes 500.
            If ListProgramacionCliente IsNot Nothing Then
                response = Me.Request.CreateResponse(Of List(Of Entities.ProgramacionCliente))(HttpStatusCode.OK, ListProgramacionCliente)
            Else
                response = Me.Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Programacion Cliente No Encontrado.!")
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
