Imports System.Net
Imports System.Net.Http
Imports System.Runtime.CompilerServices
Imports System.Web.Http
Imports Entities
Imports DAL
Imports System.Web.Http.Controllers

''' <summary>
''' Accepts a posted process-log record and saves it through DALLogProceso, answering 201 Created
''' when the save returns normally. An invalid model and an exception from the save both end as the
''' same thrown 400 "Not Valid" response. The outer handler passes those 400 responses through
''' unchanged and turns any other exception into a 404.
''' </summary>
Public Class LogProcesoController
    Inherits ApiController
    <HttpPost()> _
    <System.Web.Http.Route("api/logproceso/insert/")> _
    Public Function InsertClienteNormal(ByVal objLogProceso As LogProceso) As HttpResponseMessage
        Try
            ' ModelState holds the binding and validation result for objLogProceso, so a failed
            ' check never reaches the database.
            If (ModelState.IsValid) Then
                Dim _DALLogProceso As New DALLogProceso
                Dim id As Long = 0
                Try
                    _DALLogProceso.Save(objLogProceso)
                    ' After any successful save, both the response body and the Location header
                    ' carry the fixed value 1.
                    id = 1
                    Dim response = Request.CreateResponse(Of String)(HttpStatusCode.Created, id.ToString())
                    ' The Location header is the absolute request URI with "/" and the id
                    ' appended.
                    response.Headers.Location = New Uri(Request.RequestUri.AbsoluteUri & "/" & id.ToString())
                    Return response
                Catch ex As Exception
                    ' An exception from Save is reported exactly like an invalid model, so a
                    ' caller cannot tell the two failures apart.
                    Dim message = String.Format("Modelo no valido")
                    Dim badResponse As New HttpResponseMessage(HttpStatusCode.BadRequest)
                    badResponse.Content = JsonContent.instance(message)
                    badResponse.ReasonPhrase = "Not Valid"
                    Throw New HttpResponseException(badResponse)
                End Try
            Else
                Dim message = String.Format("Modelo no valido")
                Dim badResponse As New HttpResponseMessage(HttpStatusCode.BadRequest)
                badResponse.Content = JsonContent.instance(message)
                badResponse.ReasonPhrase = "Not Valid"
                Throw New HttpResponseException(badResponse)
            End If

        Catch ex As HttpResponseException
            ' Rethrowing keeps the 400 responses built above; without this clause, the general
            ' handler below would turn them into 404.
            Throw
        Catch ex As Exception
            ' Any other error: 404 with the exception message.
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.NotFound) With {
    .Content = JsonContent.instance(ex.Message),
    .ReasonPhrase = "Not Found"
    })
        End Try
    End Function

End Class
