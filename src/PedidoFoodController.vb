Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports Entities
Imports DAL
Imports System.Collections.Generic
Imports LibPrintTicket
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports Newtonsoft.Json.Linq
Imports System.Configuration
Imports log4net

Public Class PedidoFoodController
    Inherits System.Web.Http.ApiController

    ''' <summary>
    ''' Lists the orders that ListPedidoFood returns for id and fills each order's
    ''' CollectionDetailOrder with one ListDetPedidoFood call per order, so N orders cost N+1 DAL
    ''' calls.
    ''' </summary>
    <HttpGet()>
    Public Function GetValues(ByVal id As String) As System.Net.Http.HttpResponseMessage
        Dim response As System.Net.Http.HttpResponseMessage = Nothing
        ' Log of actions
        Dim usuario As String
        usuario = (RequestContext.Principal.Identity.Name)

        ' Opened before the Try and closed in Finally only while IsOpen, so every exit from the
        ' Try releases it.
        Dim log As LogFile = New LogFile(ConfigurationManager.AppSettings("FileLogsPath"))
        Dim start As DateTime = Now
        Try
            'Objetos de Conversion Quasadex
            Dim obj As New DALPedidoFood
            Dim lista As New List(Of PedidoFood)

            Dim objDet As New DALDetPedidoFood


            lista = obj.ListPedidoFood(id)

            ' Setting the property on item changes the element held in lista, so the response
            ' carries each order's lines nested inside it.
            For Each item In lista
                Dim listDetalle As New List(Of Entities.detPedidoFood)
                listDetalle = objDet.ListDetPedidoFood(item.IdPedido)
                item.CollectionDetailOrder = listDetalle

            Next

            If Not lista Is Nothing Then
                response = Request.CreateResponse(HttpStatusCode.OK, lista)
            Else
                response = Request.CreateResponse(HttpStatusCode.NotFound, "Pedidos No Encontrados.!")
            End If
            Return response

        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
                .Content = JsonContent.instance(Utils.getMessage(ex)),
                .ReasonPhrase = "Server Error"
            })
        Finally
            If log.IsOpen Then log.CloseLog()
        End Try
    End Function

    ''' <summary>
    ''' Web API picks this overload when no id is supplied; it does the same work over every order
    ''' from the parameterless ListPedidoFood, without the log file.
    ''' </summary>
    <HttpGet()>
    Public Function GetValues() As System.Net.Http.HttpResponseMessage
        Dim response As System.Net.Http.HttpResponseMessage = Nothing
        Dim start As DateTime = Now
        Try
            'Obejgos de Quasadex 
            Dim obj As New DALPedidoFood
            Dim objDet As New DALDetPedidoFood
            Dim lista As New List(Of PedidoFood)

            lista = obj.ListPedidoFood()


            For Each item In lista
                Dim listDetalle As New List(Of Entities.detPedidoFood)
                listDetalle = objDet.ListDetPedidoFood(item.IdPedido)
                item.CollectionDetailOrder = listDetalle

            Next

            If Not lista Is Nothing Then
                response = Request.CreateResponse(HttpStatusCode.OK, lista)
            Else
                response = Request.CreateResponse(HttpStatusCode.NotFound, "Pedidos No Encontrados.!")
            End If
            Return response

        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
                .Content = JsonContent.instance(Utils.getMessage(ex)),
                .ReasonPhrase = "Server Error"
            })
        End Try
    End Function
    ' GET action
    <HttpGet()>
    <Web.Http.Route("api/pedidofood/listbyIdUsuario/{id}")>
    Public Function GetByListIdUsuario(ByVal id As String) As System.Net.Http.HttpResponseMessage
        ' Reached through the listbyIdUsuario/{id} route: lists the user's orders, attaches their
        ' lines and also loads each line's Product by IdProducto, so 3 orders with 4 lines each
        ' cost 1 + 3 + 12 DAL calls.
        Dim response As System.Net.Http.HttpResponseMessage = Nothing
        Dim start As DateTime = Now
        Try
            'Obejgos de Quasadex 
            Dim obj As New DALPedidoFood
            Dim objDet As New DALDetPedidoFood
            Dim objProduct As New DALProductLocal

            Dim lista As New List(Of PedidoFood)

            lista = obj.ListPedidoFoodByIdUsuario(id)


            For Each item In lista
                Dim listDetalle As New List(Of Entities.detPedidoFood)
                listDetalle = objDet.ListDetPedidoFood(item.IdPedido)

                For Each det In listDetalle
                    det.Product = objProduct.SearchById(det.IdProducto)
                Next

                item.CollectionDetailOrder = listDetalle

            Next


            If Not lista Is Nothing Then
                response = Request.CreateResponse(HttpStatusCode.OK, lista)
            Else
                response = Request.CreateResponse(HttpStatusCode.NotFound, "Pedidos No Encontrados.!")
            End If
            Return response

        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
                .Content = JsonContent.instance(Utils.getMessage(ex)),
                .ReasonPhrase = "Server Error"
            })
        End Try
    End Function
    ''' <summary>
    ''' Creates an order with its detail lines in one transaction and answers 201 with the new id as
    ''' text and a Location built from the DefaultApi route.
    ''' </summary>
    Public Function PostValue(objOrder As PedidoFood) As System.Net.Http.HttpResponseMessage
        Try

            ' Invalid binding is rejected with 400 before anything is written; the outer Catch for
            ' HttpResponseException rethrows it unchanged.
            If Not ModelState.IsValid Then
                Dim resp = New System.Net.Http.HttpResponseMessage(HttpStatusCode.BadRequest)
                resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                resp.ReasonPhrase = "Not Valid"
                Throw New HttpResponseException(resp)
            End If
            Dim objFood As New DAL.DALPedidoFood
            Dim newOrder As New Entities.PedidoFood
            Dim newDet As DAL.DALDetPedidoFood = New DALDetPedidoFood
            'Se crea la variable de tipo entidad a insertar
            newOrder = objOrder
            newOrder.StatusType = Entities.Enumerator.StatusType.AC
            Dim index As Long = 0
            Try
                ' The scope makes the header and line inserts commit together: if any insert
                ' throws, Complete is never reached and disposing the scope rolls all of them
                ' back, so no header is left without its lines.
                Using scope As New Transactions.TransactionScope()
                    objFood.InsertPedidoFood(newOrder)
                    ' A posted order whose CollectionDetailOrder is Nothing throws here, rolls
                    ' back the header insert and ends as the 400 below.
                    For Each item In newOrder.CollectionDetailOrder
                        ' Each line takes IdPedido from newOrder after InsertPedidoFood, so that
                        ' insert must have filled newOrder.IdPedido before this loop runs.
                        item.IdPedido = newOrder.IdPedido
                        item.StatusType = Entities.Enumerator.StatusType.AC
                        objFood.InsertDetPedidoFood(item)
                    Next
                    scope.Complete()
                End Using
                index = newOrder.IdPedido

                ' Example: if the insert set IdPedido to 57, the body is "57" and Location is the
                ' DefaultApi URL with id 57.
                Dim response = Request.CreateResponse(HttpStatusCode.Created, CStr(index))
                response.Headers.Location = New Uri(Url.Link("DefaultApi", New With {.id = index}))
                Return response

            Catch ex As Exception
                ' Every failure inside this block, including a database error or an unresolvable
                ' Location, is reported as 400 Modelo no valido rather than 500.
                Dim resp = New System.Net.Http.HttpResponseMessage(HttpStatusCode.BadRequest)
                resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                resp.ReasonPhrase = "Not Valid"
                Throw New HttpResponseException(resp)
            End Try

        Catch ex As HttpResponseException
            ' Rethrown as is so the 400 responses built above are not rewrapped as 404 by the next
            ' Catch.
            Throw
        Catch ex As Exception
            ' Errors outside the inner block, such as building the DAL objects, become 404
            ' carrying the raw exception message.
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.NotFound) With {
                .Content = JsonContent.instance(ex.Message),
                .ReasonPhrase = "Not Found"
            })
        End Try
    End Function

    ''' <summary>
    ''' Appends detail lines to an existing order only while its stored Estado equals 1; otherwise
    ''' it answers 304 with body "0".
    ''' </summary>
    Public Function PutValue(id As Long, detPed As PedidoFood) As System.Net.Http.HttpResponseMessage
        Try

            If Not ModelState.IsValid Then
                Dim resp = New System.Net.Http.HttpResponseMessage(HttpStatusCode.BadRequest)
                resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                resp.ReasonPhrase = "Not Valid"
                Throw New HttpResponseException(resp)
            End If
            Dim objFood As New DAL.DALPedidoFood
            Dim objOrder As DAL.DALPedidoFood = New DALPedidoFood
            Dim objOrderActual As Entities.PedidoFood
            ' CInt narrows the Long route id, so an id above 2147483647, e.g. 3000000000, throws
            ' OverflowException here, outside the inner Try, and the outer Catch answers 404.
            objOrderActual = objOrder.SearchById(CInt(id))
            Dim objDet As New DAL.DALDetPedidoFood
            'Se crea la variable de tipo entidad a insertar
            Dim newOrder As Entities.PedidoFood
            newOrder = detPed
            ' The EA status is set only on the posted object; below, only detail rows are inserted
            ' and the stored header is just read.
            newOrder.StatusType = Entities.Enumerator.StatusType.EA

            Try
                ' If SearchById found no order, reading Estado throws and the request ends as 400
                ' Modelo no valido.
                If objOrderActual.Estado = 1 Then
                    Using scope As New Transactions.TransactionScope()
                        For Each item In newOrder.CollectionDetailOrder
                            ' Lines are tied to the route id, and all inserts share one scope, so
                            ' either every posted line is added or none is.
                            item.IdPedido = id

                            objFood.InsertDetPedidoFood(item)
                        Next
                        scope.Complete()
                    End Using
                    ' The returned id and Location take IdPedido from the posted body.
                    Dim response = Request.CreateResponse(HttpStatusCode.Accepted, CStr(newOrder.IdPedido))
                    response.Headers.Location = New Uri(Url.Link("DefaultApi", New With {.id = newOrder.IdPedido}))
                    Return response

                Else
                    ' 304 is sent with a body and a Location, using 0 as the id in both.
                    Dim response = Request.CreateResponse(HttpStatusCode.NotModified, CStr(0))
                    response.Headers.Location = New Uri(Url.Link("DefaultApi", New With {.id = 0}))
                    Return response
                End If
            Catch ex As Exception
                Dim resp = New System.Net.Http.HttpResponseMessage(HttpStatusCode.BadRequest)
                resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                resp.ReasonPhrase = "Not Valid"
                Throw New HttpResponseException(resp)
            End Try

        Catch ex As HttpResponseException
            ' Rethrown as is so the 400 responses above keep their status instead of becoming 404.
            Throw
        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.NotFound) With {
                .Content = JsonContent.instance(ex.Message),
                .ReasonPhrase = "Not Found"
            })
        End Try
    End Function
End Class
