Imports System.Web.Http
Imports System.Net
Imports System.Net.Http
Imports DAL
Imports Entities
Public Class CobrosPendientesController
    Inherits ApiController
    ' POST api/cobrospendientes
    Function PostValue(ByVal objOrder As CobrosPendientes) As HttpResponseMessage
        ' Any HttpResponseException raised inside passes through unchanged. Any other exception is
        ' turned into a 404 that carries the exception message.
        Try
            If ModelState.IsValid Then
                Dim dao As New DALCobrosPendientes
                Dim dto As New CobrosPendientes
                dto = objOrder
                ' The incoming record is flagged with the _insertar status before dao.Save
                ' receives it.
                dto.StatusType = Entities.Enumerator.StatusType._insertar
                Dim id As Long = 0
                Try
                    dao.Save(dto)
                    ' idCobro is read after Save, so the response reports whatever id the save
                    ' left on the object. For example, if Save sets idCobro to 17, the client gets
                    ' a 201 with body 17 and a Location built from the DefaultApi route with id
                    ' 17.
                    id = dto.idCobro
                    Dim response As HttpResponseMessage = Request.CreateResponse(Of String)(HttpStatusCode.Created, id)
                    response.Headers.Location = New Uri(Url.Link("DefaultApi", New With {.id = id}))
                    Return response
                Catch ex As Exception
                    ' A failure while saving or building the response gets the same 400 "Modelo no
                    ' valido" body as an invalid model.
                    Dim response As New HttpResponseMessage(HttpStatusCode.BadRequest)
                    response.Content = JsonContent.instance(String.Format("Modelo no valido"))
                    response.ReasonPhrase = "Not Valid"
                    Throw New HttpResponseException(response)
                End Try
            Else
                ' An invalid model is thrown as an HttpResponseException, so the outer handler
                ' rethrows it rather than wrapping it in a 404.
                Dim response As New HttpResponseMessage(HttpStatusCode.BadRequest)
                response.Content = JsonContent.instance(String.Format("Modelo no valido"))
                response.ReasonPhrase = "Not Valid"
                Throw New HttpResponseException(response)
            End If
        Catch ex As HttpResponseException
            Throw
        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.NotFound) With {.Content = JsonContent.instance(ex.Message), .ReasonPhrase = "Not Found"})
        End Try
    End Function
End Class
