Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports DAL
Imports Entities

''' <summary>
''' Web API controller for mobile orders ("pedidos"). Its read actions load orders through the DAL
''' classes and attach detail lines, payments or product data before returning them as JSON. Its
''' write actions take a PedidoMovil from the request body, change that same object and save it.
''' Where a TransactionScope is used, the header, details and advance payment commit together.
''' Several actions start by turning a device identifier into a parameter record with
''' DALParametroMobil.searchByImei, and fields of that record choose which orders are read. Each
''' action creates its own DAL objects, so no state is shared between requests.
''' </summary>
Public Class PedidoMovilController
    Inherits System.Web.Http.ApiController


    ' GET api/getmovimientos
    <HttpGet()>
    <Route("api/pedidomovil/list/{id}")>
    Public Function GetValues(id As String) As System.Net.Http.HttpResponseMessage

        Dim daoVendedor = New DALVendedorDistribucion
        ' This lookup runs before the Try, so an exception here does not reach the 500 handler
        ' below and goes to the framework instead.
        Dim par = New DALParametroMobil().searchByImei(id)
        Try
            Dim daoPedido As New DALPedidoMovil
            Dim collPedido As New List(Of PedidoMovil)
            Dim daoDetPedido As New DALDetPedidoMovil

            ' When the device is unknown, the empty list created above is returned, so the client
            ' gets 200 with an empty array.
            If par IsNot Nothing Then

                ' The Par3 field of the device's parameter record selects the orders through
                ' ListByUserTransportista.
                collPedido = daoPedido.ListByUserTransportista(par.Par3)
                ' If the DAL returns Nothing, collPedido becomes Nothing and the response is 200
                ' with a null body.
                If collPedido IsNot Nothing Then
                    ' Runs one detail query per order. A list of 20 orders costs 21 database calls
                    ' in total.
                    For Each objPedido As PedidoMovil In collPedido
                        Dim collDetPedido As New List(Of DetPedidoMovil)
                        collDetPedido = daoDetPedido.ListByPedidoId(objPedido.IdPedido)
                        objPedido.collectionDetPedidosMobil = collDetPedido
                    Next
                End If
            End If

            Return Request.CreateResponse(Net.HttpStatusCode.OK, collPedido)

        Catch ex As Exception
            ' Any failure in the Try becomes a 500 response with reason "Server Error", and its
            ' body holds the text from Utils.getMessage.
            Throw New HttpResponseException(New System.Net.Http.HttpResponseMessage(Net.HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        End Try

    End Function


    ''' <summary>
    ''' Returns one order by its numeric id, with each detail line carrying its product and
    ''' price-list entry.
    ''' </summary>
    <HttpGet()>
    <Route("api/pedidomovil/getpedido/{id}")>
    Public Function GetPedidoById(id As Long) As System.Net.Http.HttpResponseMessage

        Try
            Dim daoPedido As New DALPedidoMovil
            ' Declared without a type, so objPedido is an Object and the members below are
            ' resolved late.
            Dim objPedido = Nothing
            'Obteniendo Pedido
            Dim daoPayment = New DALPagoCliente
            Dim daopProduct = New DALListaPrecioProducto
            Dim daoProduct = New DALProduct
            Dim daoDetPedido = New DALDetPedidoMovil
            '-- Obteniendo Pedido
            objPedido = daoPedido.getByIdPedido(id)
            ' When no order matches, the loop is skipped and the response at the end is 200 with a
            ' null body.
            If objPedido IsNot Nothing Then
                Dim collDetPedido As New List(Of DetPedidoMovil)
                collDetPedido = daoDetPedido.ListByPedidoId(objPedido.IdPedido)
                objPedido.collectionDetPedidosMobil = collDetPedido
                ' Makes two extra lookups per detail line: the product by IdProducto and the
                ' price-list product by IdTipo.
                For Each det As DetPedidoMovil In objPedido.collectionDetPedidosMobil
                    det.product = daoProduct.SearchById(det.IdProducto)
                    det.priceListProduct = daopProduct.SearchById(det.IdTipo)
                Next

            End If

            ' CType turns the Object back into PedidoMovil, so the response is created for that
            ' type.
            Return Request.CreateResponse(Net.HttpStatusCode.OK, CType(objPedido, PedidoMovil))

        Catch ex As Exception
            Throw New HttpResponseException(New System.Net.Http.HttpResponseMessage(Net.HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        End Try
    End Function


    ' GET api/getmovimientos
    <HttpGet()>
    <Route("api/pedidomovil/listsaldos/{id}")>
    Public Function GetValuesSaldos(id As String) As System.Net.Http.HttpResponseMessage


        Try
            ' Unlike GetValues, the device lookup here is inside the Try, so its failures become
            ' 500 responses.
            Dim par = New DALParametroMobil().searchByImei(id)

            ' The visit profile is read only when the device is known, using the record's
            ' IdCodigo.
            Dim visita = If(par Is Nothing, Nothing, New DALVisitaMovil().GetVisitaMovil(par.IdCodigo))
            ' Builds a fragment of a WHERE clause. Each condition starts with " and ", so the DAL
            ' can append the fragment after its own conditions.
            Dim strFiltro As String = ""
            If visita IsNot Nothing Then
                If visita.IdGrupo IsNot Nothing AndAlso visita.IdGrupo.Length > 0 Then
                    ' Doubling single quotes keeps the value inside the SQL literal. For example,
                    ' A'B becomes A''B.
                    strFiltro &= " and c.IdGrupoCliente='" & visita.IdGrupo.Replace("'", "''") & "' "
                End If
                If visita.IdTipoCiudad IsNot Nothing AndAlso visita.IdTipoCiudad.Length > 0 Then
                    strFiltro &= " and c.IdTipoCiudad='" & visita.IdTipoCiudad.Replace("'", "''") & "' "
                End If
                ' Numeric filters are added only when they are positive. Zero or below means no
                ' filter on that column.
                If visita.IdTipoNegocio > 0 Then
                    strFiltro &= " and c.IdNegocio= " & visita.IdTipoNegocio & "  "
                End If
                If visita.IdRuta > 0 Then
                    strFiltro &= " and c.IdRuta= " & visita.IdRuta & "  "
                End If
                If visita.IdZona > 0 Then
                    strFiltro &= " and c.IdZona= " & visita.IdZona & "  "
                End If
                If visita.IdDia > 0 Then
                    ' IdDia only switches this filter on; its value is not used. The day comes
                    ' from Weekday(Now) - 1. With the default Sunday-first numbering, Sunday gives
                    ' 0, Monday gives 1 and Saturday gives 6.
                    strFiltro &= "  and c.IdCliente in (select IdCliente from tblclientediames where IdRegistro =" & (Weekday(Now) - 1) & " ) "
                End If

            End If
            Dim daoPedido As New DALPedidoMovil
            Dim collPedido As New List(Of PedidoMovil)
            Dim dao_PagoCliente = New DALPagoCliente


            ' At least one clause is required. A visit profile with no filters returns an empty
            ' list instead of every order.
            If par IsNot Nothing AndAlso strFiltro.Length > 0 Then

                collPedido = daoPedido.ListByUserSaldosFiltrado(strFiltro)
                If collPedido IsNot Nothing Then
                    For Each objPedido As PedidoMovil In collPedido
                        Dim collPagos As New List(Of PagoCliente)
                        ' Adds each order's payments, at one query per order.
                        collPagos = dao_PagoCliente.ListByIdPedido(objPedido.IdPedido)
                        objPedido.collectionPagos = collPagos
                    Next
                End If
            End If

            Return Request.CreateResponse(Net.HttpStatusCode.OK, collPedido)

        Catch ex As Exception
            Throw New HttpResponseException(New System.Net.Http.HttpResponseMessage(Net.HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        End Try

    End Function
    ' GET api/getmovimientos
    <HttpGet()>
    <Route("api/pedidomovil/listultpedido/")>
    Public Function GetUltPedidoByCustomers() As System.Net.Http.HttpResponseMessage


        ' The customer list is loaded before the Try, so failures here do not get the 500
        ' response.
        Dim dAo_cus = New DALCLientesDistribucion()
        Dim objPedido As PedidoMovil

        Dim daoDetPedido = New DALDetPedidoMovil
        Dim colCustomers As List(Of ClientesDistribucion) = dAo_cus.listAll()
        ' Keeps only the customer ids. The loop below makes one DAL call per customer.
        Dim colIdCus As IEnumerable(Of String) = (From obj In colCustomers Select obj.IdCliente).ToList
        Try
            Dim daoPedido As New DALPedidoMovil
            Dim collPedido As New List(Of PedidoMovil)
            Dim dao_PagoCliente = New DALPagoCliente

            For Each cusId As String In colIdCus
                ' Passes the literal 1 as the second argument, where GetUltPedidoByCustomersId
                ' passes the route's tipo.
                objPedido = daoPedido.ListUltPedidosByCliente(cusId, 1)
                ' Counts on ListUltPedidosByCliente returning an object whose IdCliente is Nothing
                ' when the customer has no order. Only orders that were found are kept.
                If objPedido.IdCliente IsNot Nothing Then
                    collPedido.Add(objPedido)
                End If
            Next
            ' A second pass loads detail lines only for the orders that were collected.
            If collPedido.Count > 0 Then
                For Each objPed As PedidoMovil In collPedido
                    Dim collDetPedido As New List(Of DetPedidoMovil)
                    collDetPedido = daoDetPedido.ListByPedidoId(objPed.IdPedido)
                    objPed.collectionDetPedidosMobil = collDetPedido
                Next

            End If
            Return Request.CreateResponse(Net.HttpStatusCode.OK, collPedido)

        Catch ex As Exception
            Throw New HttpResponseException(New System.Net.Http.HttpResponseMessage(Net.HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        End Try

    End Function

    ' GET api/getmovimientos
    <HttpGet()>
    <Route("api/pedidomovil/listultpedido/{id}/tipo/{tipo}")>
    Public Function GetUltPedidoByCustomersId(id As String, tipo As String) As System.Net.Http.HttpResponseMessage

        Dim daoClient = New DALCLientesDistribucion()
        Dim objPedido As PedidoMovil

        Dim daoDetPedido = New DALDetPedidoMovil
        ' The customer lookup runs outside the Try.
        Dim cliente = daoClient.getByIdCliente(id)
        Try
            Dim daoPedido As New DALPedidoMovil
            Dim collPedido As New List(Of PedidoMovil)
            Dim dao_PagoCliente = New DALPagoCliente

            ' A customer found in the database has IdCliente set. Otherwise no order is searched
            ' for.
            If cliente.IdCliente IsNot Nothing Then
                ' The tipo route value, a String, goes to the same method that
                ' GetUltPedidoByCustomers calls with 1.
                objPedido = daoPedido.ListUltPedidosByCliente(cliente.IdCliente, tipo)
                If objPedido.IdCliente IsNot Nothing Then
                    Dim collDetPedido As New List(Of DetPedidoMovil)
                    collDetPedido = daoDetPedido.ListByPedidoId(objPedido.IdPedido)
                    objPedido.collectionDetPedidosMobil = collDetPedido
                End If
            End If
            ' If the customer was not found, objPedido was never assigned and stays Nothing, so
            ' the response is 200 with a null body.
            Return Request.CreateResponse(Net.HttpStatusCode.OK, objPedido)

        Catch ex As Exception
            Throw New HttpResponseException(New System.Net.Http.HttpResponseMessage(Net.HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        End Try

    End Function

    ' POST api/pedidomovil
    Public Function PostValue(<FromBody()> objOrder As PedidoMovil) As System.Net.Http.HttpResponseMessage
        Try
            ' ModelState holds the result of binding and validating the request body.
            If ModelState.IsValid Then
                Dim dao = New DALPedidoMovil
                Dim objPedido = New PedidoMovil
                Dim daoDet = New DALDetPedidoMovil
                Dim daoParametros = New DALParametrosGeneralesMovil

                ' The new PedidoMovil above is replaced by the posted object, so every later
                ' change goes to the object from the request.
                objPedido = objOrder
                objPedido.StatusType = Enumerator.StatusType.SAVED
                ' The seller's parameter record is passed to SaveProcedure together with the
                ' order.
                Dim parametro = New DALParametroMobil().searchByIdVendedor(objPedido.IdVendedor)
                ' Only the first general-parameters row is read, and its Tipo chooses how detail
                ' lines are saved. If the table is empty, objparam is Nothing, the check below
                ' throws, and the client gets the 400 response.
                Dim objparam As ParametrosGeneralesMovil = daoParametros.ListAll.FirstOrDefault()


                Dim dao_PagoCliente = New DALPagoCliente


                Dim numPedido As Long = 0

                Try

                    ' The header, details and advance payment share one transaction. If Complete
                    ' is not reached, disposing the scope rolls everything back.
                    Using scope As New Transactions.TransactionScope()
                        ' SaveProcedure must fill objPedido.IdPedido, because the next line reads
                        ' it as the new order number.
                        dao.SaveProcedure(objPedido, parametro)

                        numPedido = objPedido.IdPedido

                        For Each det As DetPedidoMovil In objPedido.collectionDetPedidosMobil
                            ' Each detail line gets the new order number before it is saved.
                            det.IdPedido = numPedido
                            det.StatusType = Enumerator.StatusType.Active

                            ' An exact, case-sensitive match on "AVICOLA" chooses the alternative
                            ' detail procedure.
                            If objparam.Tipo = "AVICOLA" Then
                                daoDet.SaveProcedureAvicola(det)
                            Else
                                daoDet.SaveProcedure(det)

                            End If

                        Next
                        If (objPedido.resumePagos IsNot Nothing) Then
                            ' A posted IdVenta above zero only marks that an advance payment is
                            ' present. It is then replaced by the real order number. For example,
                            ' if IdVenta is 1 and the new order is 57, the payment is saved with
                            ' IdVenta 57, Numero 1 and the description ending in 57.
                            If objPedido.resumePagos.IdVenta > 0 Then
                                objPedido.resumePagos.Descripcion = "ANTICIPO MOVIL NRO PEDIDO:" & numPedido.ToString
                                objPedido.resumePagos.IdVenta = numPedido
                                objPedido.resumePagos.Numero = 1
                                dao_PagoCliente.InsertPagoCliente(objPedido.resumePagos)
                            End If

                        End If
                        scope.Complete()
                    End Using
                    ' Returns 201 with the new order number as the body.
                    Dim response = Request.CreateResponse(Of String)(Net.HttpStatusCode.Created, numPedido.ToString())

                    ' This runs after the transaction has committed, and it builds the Location
                    ' header from the "DefaultApi" route with the new id.
                    Dim link = Url.Link("DefaultApi", New With {.id = numPedido})
                    response.Headers.Location = New Uri(link)
                    Return response

                Catch ex As Exception
                    ' Any exception from the save becomes a 400 response with "Modelo no valido",
                    ' and the original exception message is dropped.
                    Dim resp As New HttpResponseMessage(HttpStatusCode.BadRequest)
                    resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                    resp.ReasonPhrase = ("Not Valid")
                    Throw New HttpResponseException(resp)
                End Try


            Else
                Dim resp As New HttpResponseMessage(HttpStatusCode.BadRequest)
                resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                resp.ReasonPhrase = ("Not Valid")

                Throw New HttpResponseException(resp)
            End If

        Catch ex As HttpResponseException
            ' Rethrows the HttpResponseException unchanged, so the 400 responses above are not
            ' turned into the 404 below.
            Throw
        Catch ex As Exception
            ' Other failures become a 404 response that carries the exception's own message.
            Throw New HttpResponseException(New System.Net.Http.HttpResponseMessage(Net.HttpStatusCode.NotFound) With {.Content = JsonContent.instance(ex.Message), .ReasonPhrase = "Not Found"})

        End Try
    End Function

    ''' <summary>
    ''' The id in the route is not used. The order to update is chosen by IdPedido in the body.
    ''' </summary>
    <HttpPut()>
    <Route("api/pedidomovil/actualizarpedido/{id}")>
    Public Function PutActualizar(ByVal id As Long, <FromBody()> detPed As PedidoMovil) As System.Net.Http.HttpResponseMessage
        Try
            If ModelState.IsValid Then
                Dim dao = New DALPedidoMovil
                Dim daoDet = New DALDetPedidoMovil
                ' The stored order is read before the transaction starts, and its state and
                ' Anticipo decide what happens next.
                Dim pedidoAntiguo = dao.getByIdPedido(detPed.IdPedido)
                Dim pedido = detPed
                pedido.StatusType = Enumerator.StatusType.UPDATED
                Try

                    Using scope As New Transactions.TransactionScope()
                        ' Only orders whose stored state is NUEVO are changed. For any other state
                        ' nothing is written, but 202 is still returned.
                        If pedidoAntiguo.estado = Enumerator.StateType.NUEVO Then
                            dao.Save(pedido)
                            ' Details are replaced, not merged. The header is saved, all existing
                            ' lines are deleted, and the posted lines are inserted again.
                            daoDet.DeleteDetailByIdPedido(pedido.IdPedido)
                            For Each det As DetPedidoMovil In pedido.collectionDetPedidosMobil
                                det.IdPedido = pedido.IdPedido
                                det.StatusType = Enumerator.StatusType.Active

                                ' Always uses SaveProcedure, with no choice of the "AVICOLA"
                                ' procedure as in PostValue.
                                daoDet.SaveProcedure(det)
                            Next
                            Dim daoPago = New DALPagoCliente
                            ' A payment is added only when its amount is positive and Anticipo
                            ' changed. For example, stored 50 and posted 80 with Monto 30 adds a
                            ' payment; posted 50 adds none.
                            If (pedido.resumePagos IsNot Nothing AndAlso pedido.resumePagos.Monto > 0 AndAlso pedido.Anticipo <> pedidoAntiguo.Anticipo) Then
                                pedido.resumePagos.Descripcion = "ANTICIPO MOVIL NRO PEDIDO:" & pedido.IdPedido.ToString
                                pedido.resumePagos.IdVenta = pedido.IdPedido
                                pedido.resumePagos.Numero = 1
                                daoPago.InsertPagoCliente(pedido.resumePagos)
                            End If



                        End If
                        scope.Complete()
                    End Using

                    ' Returns 202 with the order's IdPedido as the body.
                    Dim response = Request.CreateResponse(Of String)(Net.HttpStatusCode.Accepted, pedido.IdPedido.ToString())
                    Return response

                Catch ex As Exception
                    Dim resp As New HttpResponseMessage(HttpStatusCode.BadRequest)
                    resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                    resp.ReasonPhrase = ("Not Valid")
                    Throw New HttpResponseException(resp)
                End Try


            Else
                Dim resp As New HttpResponseMessage(HttpStatusCode.BadRequest)
                resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                resp.ReasonPhrase = ("Not Valid")

                Throw New HttpResponseException(resp)
            End If

        Catch ex As HttpResponseException
            Throw
        Catch ex As Exception
            Throw New HttpResponseException(New System.Net.Http.HttpResponseMessage(Net.HttpStatusCode.NotFound) With {.Content = JsonContent.instance(ex.Message), .ReasonPhrase = "Not Found"})

        End Try
    End Function

    ''' <summary>
    ''' Saves only the order header, with no transaction and no detail lines. The route id is not
    ''' used.
    ''' </summary>
    <HttpPut()>
    <Route("api/pedidomovil/actualizar/{id}")>
    Public Function PutActualizarPedido(ByVal id As Long, <FromBody()> detPed As PedidoMovil) As System.Net.Http.HttpResponseMessage
        Try
            If ModelState.IsValid Then
                Dim dao = New DALPedidoMovil
                Dim daoDet = New DALDetPedidoMovil
                Dim pedido = detPed
                pedido.StatusType = Enumerator.StatusType.UPDATED
                Try


                    dao.Save(pedido)

                    Dim daoPago = New DALPagoCliente


                    ' The body is IdPedidoServer, not IdPedido as in PutActualizar.
                    Dim response = Request.CreateResponse(Of String)(Net.HttpStatusCode.Accepted, pedido.IdPedidoServer.ToString())
                    Return response

                Catch ex As Exception
                    Dim resp As New HttpResponseMessage(HttpStatusCode.BadRequest)
                    resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                    resp.ReasonPhrase = ("Not Valid")
                    Throw New HttpResponseException(resp)
                End Try


            Else
                Dim resp As New HttpResponseMessage(HttpStatusCode.BadRequest)
                resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                resp.ReasonPhrase = ("Not Valid")

                Throw New HttpResponseException(resp)
            End If

        Catch ex As HttpResponseException
            Throw
        Catch ex As Exception
            Throw New HttpResponseException(New System.Net.Http.HttpResponseMessage(Net.HttpStatusCode.NotFound) With {.Content = JsonContent.instance(ex.Message), .ReasonPhrase = "Not Found"})

        End Try
    End Function

    ''' <summary>
    ''' Has no Route attribute, so it can only be reached through convention routes, where the Put
    ''' prefix maps it to HTTP PUT.
    ''' </summary>
    Public Function PutActualizarAntiguo(ByVal id As Long, <FromBody()> detPed As PedidoMovil) As System.Net.Http.HttpResponseMessage
        Try
            If ModelState.IsValid Then
                Dim dao = New DALPedidoMovil
                ' A missing stored order is allowed here; the payment check below handles Nothing.
                Dim pedidoAntiguo = dao.getByIdPedido(detPed.IdPedido)

                Dim pedido = detPed
                pedido.StatusType = Enumerator.StatusType.UPDATED

                Dim daoPago = New DALPagoCliente
                Try


                    Using scope As New Transactions.TransactionScope()
                        dao.Save(pedido)

                        ' Unlike PutActualizar, there is no state check, and a payment is also
                        ' added when no stored order exists. Numero is not set here.
                        If (pedido.resumePagos IsNot Nothing AndAlso pedido.resumePagos.Monto > 0 AndAlso (pedidoAntiguo Is Nothing OrElse pedido.Anticipo <> pedidoAntiguo.Anticipo)) Then
                            ' The description uses IdPedidoServer, while IdVenta below takes
                            ' IdPedido.
                            pedido.resumePagos.Descripcion = "ANTICIPO MOVIL NRO PEDIDO:" & pedido.IdPedidoServer.ToString
                            pedido.resumePagos.IdVenta = pedido.IdPedido
                            daoPago.InsertPagoCliente(pedido.resumePagos)
                        End If
                        scope.Complete()
                    End Using


                    Dim response = Request.CreateResponse(Of String)(Net.HttpStatusCode.Accepted, pedido.IdPedidoServer.ToString())
                    Return response

                Catch ex As Exception
                    Dim resp As New HttpResponseMessage(HttpStatusCode.BadRequest)
                    resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                    resp.ReasonPhrase = ("Not Valid")
                    Throw New HttpResponseException(resp)
                End Try


            Else
                Dim resp As New HttpResponseMessage(HttpStatusCode.BadRequest)
                resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                resp.ReasonPhrase = ("Not Valid")

                Throw New HttpResponseException(resp)
            End If

        Catch ex As HttpResponseException
            Throw
        Catch ex As Exception
            Throw New HttpResponseException(New System.Net.Http.HttpResponseMessage(Net.HttpStatusCode.NotFound) With {.Content = JsonContent.instance(ex.Message), .ReasonPhrase = "Not Found"})

        End Try
    End Function

    <HttpPost()>
    <Route("api/pedidomovil/factura/{imei}")>
    Public Function PostFactura(ByVal imei As String, <FromBody()> objOrder As PedidoMovil) As System.Net.Http.HttpResponseMessage
        Try
            If ModelState.IsValid Then
                Dim dao = New DALPedidoMovil
                Dim objPedido = New PedidoMovil
                Dim daoDet = New DALDetPedidoMovil


                objPedido = objOrder
                objPedido.StatusType = Enumerator.StatusType.SAVED
                Dim dao_Param As New DALParametroMobil()
                ' The number returned to the client comes from the posted IdPedidoServer, not from
                ' the database.
                Dim numPedido As Long = objPedido.IdPedidoServer
                ' The device's parameter record is passed to InsertFactura with the order.
                Dim paramImei As ParametroMobil = dao_Param.searchByImei(imei)


                Try
                    ' The invoice is inserted only when ControlCode is present. Otherwise 201 is
                    ' returned with nothing saved.
                    If (objPedido.ControlCode IsNot Nothing) Then
                        ' estado is set to 1 on the posted order before the insert.
                        objPedido.estado = 1
                        dao.InsertFactura(objPedido, paramImei)
                    End If


                    Dim response = Request.CreateResponse(Of String)(Net.HttpStatusCode.Created, CStr(numPedido))

                    Return response

                Catch ex As Exception
                    Dim resp As New HttpResponseMessage(HttpStatusCode.BadRequest)
                    resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                    resp.ReasonPhrase = ("Not Valid")
                    Throw New HttpResponseException(resp)
                End Try


            Else
                Dim resp As New HttpResponseMessage(HttpStatusCode.BadRequest)
                resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                resp.ReasonPhrase = ("Not Valid")

                Throw New HttpResponseException(resp)
            End If

        Catch ex As HttpResponseException
            Throw
        Catch ex As Exception
            Throw New HttpResponseException(New System.Net.Http.HttpResponseMessage(Net.HttpStatusCode.NotFound) With {.Content = JsonContent.instance(ex.Message), .ReasonPhrase = "Not Found"})

        End Try
    End Function

End Class
