Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports DAL
Imports Entities


Public Class MCobrosPendientesController
    Inherits ApiController

    ' GET api/mcobrospendientes/5
    <HttpGet()>
    Function GetValue(id As String) As Long
        ' The id names a collector. Their idCobrador selects the pending-collections register, and
        ' only that register's idRegistro is returned as the result.
        Try
            Dim daoCobrador As New DALCobrador
            Dim mcobrador As Cobrador = daoCobrador.SearchByIdCobrador(id)
            Dim dao As New DALMCobrosPendientes
            Return dao.SearchByCobrador(mcobrador.idCobrador).idRegistro
        Catch ex As Exception
            ' An exception from either lookup, or from reading idRegistro, becomes a 500.
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        End Try
    End Function

    ' POST api/mcobrospendientes
    Function PostValue(user As Cobrador) As HttpResponseMessage
        Try
            'Consultamos a la DB
            If ModelState.IsValid Then
                ' Closes the posted collector's open register by totalling the collections
                ' recorded under it.
                Dim dao As New DALMCobrosPendientes
                Dim dto As MCobrosPendientes = dao.SearchByCobrador(user.idCobrador)
                ' All CobrosPendientes rows filed under the register's idRegistro are loaded.
                ' These rows are what the total below is built from.
                Dim listaCobro As List(Of CobrosPendientes) = (New DALCobrosPendientes).ListCobrosByIdRegistro(dto.idRegistro)
                dto.StatusType = Entities.Enumerator.StatusType._actualizacion
                Try
                    ' Closing stamps the current time. It sets cobrado to the sum of monto and
                    ' saldoFinal to saldoInicial minus cobrado. For example, saldoInicial 500 with
                    ' amounts 120 and 80 gives cobrado 200 and saldoFinal 300.
                    dto.cierre = Now
                    ' An empty list sums to 0, which leaves saldoFinal equal to saldoInicial.
                    dto.cobrado = listaCobro.Select(Function(obj) obj.monto).Sum()
                    dto.saldoFinal = dto.saldoInicial - dto.cobrado
                    ' The register is saved with estado 2 as an update, not as a new row.
                    dto.estado = 2
                    dao.Save(dto)
                    ' A 201 is returned, with idRegistro as both the body and the id in the
                    ' DefaultApi Location link.
                    Dim response As HttpResponseMessage = Request.CreateResponse(Of String)(HttpStatusCode.Created, dto.idRegistro)
                    response.Headers.Location = New Uri(Url.Link("DefaultApi", New With {.id = dto.idRegistro}))
                    Return response
                Catch ex As Exception
                    ' A failure while saving or building the response gets the same 400 body as an
                    ' invalid model.
                    Dim response As New HttpResponseMessage(HttpStatusCode.BadRequest)
                    response.Content = JsonContent.instance(String.Format("Modelo no valido"))
                    response.ReasonPhrase = "Not Valid"
                    Throw New HttpResponseException(response)
                End Try
            Else
                Dim response As New HttpResponseMessage(HttpStatusCode.BadRequest)
                response.Content = JsonContent.instance(String.Format("Modelo no valido"))
                response.ReasonPhrase = "Not Valid"
                Throw New HttpResponseException(response)
            End If
        Catch ex As HttpResponseException
            Throw
        Catch ex As Exception
            ' A failure in the two lookups before the inner block lands here as a 404 with the
            ' exception message.
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.NotFound) With {.Content = JsonContent.instance(ex.Message), .ReasonPhrase = "Not Found"})
        End Try
    End Function
End Class
