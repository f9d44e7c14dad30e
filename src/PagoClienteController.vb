Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports System.Web.Http.ModelBinding
Imports Entities
Imports DAL
Imports System.Web.Http.Controllers
Imports log4net
Imports System.Configuration
''' <summary>
''' Lists food orders with their detail lines and records customer payments.
''' </summary>
Public Class PagoClienteController
    Inherits System.Web.Http.ApiController

    <HttpGet>
    Public Function GetValues() As HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing

        Dim name As String = RequestContext.Principal.Identity.Name
        ' The log file path comes from the FileLogsPath app setting. The Finally block closes the
        ' file if it is open, on both the success and the error path.
        Dim objLogFile As New LogFile(ConfigurationManager.AppSettings("FileLogsPath"))
        Dim fechainit As Date = Now
        Try
            ' Orders are loaded first, then ListDetPedidoFood runs once per order, so N orders
            ' cost N + 1 DAL calls. Each order's CollectionDetailOrder is replaced with its lines.
            Dim objDal As New DALPedidoFood()
            Dim objDalDetPedidoFood As New DALDetPedidoFood()
            Dim lstPedidos As List(Of Entities.PedidoFood) = objDal.ListPedidoFood

            For Each item As Entities.PedidoFood In lstPedidos
                Dim lstdetpedidofood As New List(Of Entities.detPedidoFood)
                lstdetpedidofood = objDalDetPedidoFood.ListDetPedidoFood(item.IdPedido)
                item.CollectionDetailOrder = lstdetpedidofood
            Next
            ' Only Nothing from ListPedidoFood gives 404. An empty list returns 200 with an empty
            ' array.
            If lstPedidos IsNot Nothing Then
                response = Me.Request.CreateResponse(Of List(Of Entities.PedidoFood))(HttpStatusCode.OK, lstPedidos)
            Else
                response = Me.Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Pedidos No Encontrados.!")
            End If

            Return response
        Catch ex As Exception
            ' Create a new HttpResponseMessage object with the error detail.
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
                                                   .Content = JsonContent.instance(getMessage(ex)),
                                                   .ReasonPhrase = "Server Error"
                                               })
        Finally
            If objLogFile.IsOpen Then
                objLogFile.CloseLog()
            End If
        End Try
    End Function
    ''' <summary>
    ''' POST by naming convention. It checks the bound model, inserts the payment and answers 201
    ''' with the new IdPago both as body text and in the Location header.
    ''' </summary>
    Public Function PostValue(ByVal objPago As Entities.PagoCliente) As HttpResponseMessage
        Try
            If Me.ModelState.IsValid Then
                Dim dalparametro As New DALParametroMobil()
                Dim dalpago = New DALPagoCliente()
                Try
                    ' Numero is reset to 0 before the insert, so any value the client posted is
                    ' discarded.
                    objPago.Numero = 0
                    dalpago.InsertPagoCliente(objPago)

                    ' IdPago is read from the same object after InsertPagoCliente, and the
                    ' response relies on that to carry the stored id.
                    Dim response As HttpResponseMessage = Request.CreateResponse(Of String)(HttpStatusCode.Created, CStr(objPago.IdPago))
                    response.Headers.Location = New Uri(Url.Link("DefaultApi", New With {.id = objPago.IdPago}))
                    Return response
                Catch ex1 As Exception
                    Dim response = New HttpResponseMessage(HttpStatusCode.BadRequest) With {
                .Content = JsonContent.instance(String.Format("Modelo no valido")),
                .ReasonPhrase = "Not Valid"
            }
                    Throw New HttpResponseException(response)
                End Try
            Else
                Dim response = New HttpResponseMessage(HttpStatusCode.BadRequest) With {
                .Content = JsonContent.instance(String.Format("Modelo no valido")),
                .ReasonPhrase = "Not Valid"
            }
                Throw New HttpResponseException(response)
            End If
        Catch ex As HttpResponseException
            ' Lets the 400 responses pass through unchanged instead of being rewrapped as 404 by
            ' the general catch.
            Throw
        Catch ex As Exception
            ' Create a new HttpResponseMessage object with the error detail.
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.NotFound) With {
                                                   .Content = JsonContent.instance(ex.Message),
                                                   .ReasonPhrase = "Not Found"
                                               })
        End Try
    End Function
End Class
