Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports System.Web.Http.ModelBinding
Imports Entities
Imports DAL
Imports System.Web.Http.Controllers

''' <summary>
''' Returns a mobile device's parameter row, looked up by the id in the request.
''' </summary>
Public Class ParametrosMobilController
    Inherits System.Web.Http.ApiController
    <HttpGet>
    Public Function GetValue(ByVal id As String) As HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Dim name As String = RequestContext.Principal.Identity.Name
        Try
            Dim dalParametroMobil = New DALParametroMobil()
            Dim parametroMobil As New Entities.ParametroMobil()
            ' The id string goes straight to searchAllofDefault, and the object created on the
            ' line above is replaced by its result.
            parametroMobil = dalParametroMobil.searchAllofDefault(id)

            ' A Nothing result becomes 404 "PARAMETRO No Encontrado". Any exception during the
            ' lookup becomes 500 with the text produced by getMessage.
            If parametroMobil IsNot Nothing Then
                response = Me.Request.CreateResponse(Of Entities.ParametroMobil)(HttpStatusCode.OK, parametroMobil)
            Else
                response = Me.Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "PARAMETRO No Encontrado.!")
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
