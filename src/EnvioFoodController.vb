Imports System.Web.Http
Imports System.Net
Imports System.Net.Http
Imports System.Configuration
Imports DAL
Imports Entities
Public Class EnvioFoodController
    Inherits ApiController
    ' POST api/enviofood
    <HttpPost()>
    Function PostValue(ByVal objOrder As EnvioFood) As HttpResponseMessage
        ' Same outer pattern as the other POST handlers: HttpResponseExceptions pass through, and
        ' every other exception becomes a 404 carrying its message.
        Try
            If ModelState.IsValid Then
                Dim dao As New DALEnvioFood
                Dim dto As New EnvioFood
                Dim dao2 As New DALDetailOrderMobile
                dto = objOrder
                ' The shipment is saved as an update (_actualizacion), not as an insert.
                dto.StatusType = Entities.Enumerator.StatusType._actualizacion
                Dim id As Long = 0
                Try
                    ' Estado is set to 2 whatever value the client sent.
                    dto.Estado = 2
                    dao.Save(dto)
                    id = dto.IdEnvio
                Catch ex As Exception
                    ' The save error is rethrown unchanged. Because it is not an
                    ' HttpResponseException, the outer handler reports it as a 404, unlike the 400
                    ' used by CobrosPendientesController.
                    Throw
                End Try

                ' A 201 is returned whose body and Location use IdEnvio as it stands after the
                ' save.
                Dim response As HttpResponseMessage = Request.CreateResponse(Of String)(HttpStatusCode.Created, id)
                response.Headers.Location = New Uri(Url.Link("DefaultApi", New With {.id = id}))
                Return response
            Else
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
    <HttpGet()>
    Function GetValues(ByVal id As String) As System.Net.Http.HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Dim login As String = RequestContext.Principal.Identity.Name
        Dim log As LogFile = New LogFile(ConfigurationManager.AppSettings("FileLogsPath"))
        Dim TimeInitRequest As Date = Now
        Try
            Dim daoEnvio As New DALEnvioFood
            Dim daoPedido As New DALPedidoFood
            Dim lista As New List(Of EnvioFood)
            lista = daoEnvio.ListEnvioFood(id)
            ' Both a Nothing result and an empty list give a 404, so only a non-empty list reaches
            ' the update loop.
            If lista IsNot Nothing AndAlso lista.Count > 0 Then
                response = Request.CreateResponse(HttpStatusCode.OK, lista)
                ' For each shipment, the shipment is saved first. Then its PedidoFood is loaded by
                ' IdPedido, updated and saved. No transaction is shown, so if one save throws, the
                ' earlier saves remain and the client gets a 500.
                For Each envio As EnvioFood In lista
                    envio.enuStatusType = Enumerator.StatusType._actualizacion
                    envio.Estado = 40
                    daoEnvio.Save(envio)
                    Dim pedido As PedidoFood = daoPedido.SearchById(envio.IdPedido)
                    pedido.Estado = 3
                    pedido.enuStatusType = Enumerator.StatusType._actualizacion
                    daoPedido.Save(pedido)
                Next
            Else
                response = Request.CreateResponse(HttpStatusCode.NotFound, "Envios No Encontrados.!")
            End If

            Return response
        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        Finally
            If log.IsOpen Then log.CloseLog()
        End Try
    End Function
End Class
