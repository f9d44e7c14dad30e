Imports System.Configuration
Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports Entities
Imports DAL

''' <summary>
''' Web API controller for customer, supplier and price-related customer endpoints; each action
''' creates its own DAL object per call, so no state is shared between requests.
''' </summary>
Public Class ClientesController
    Inherits System.Web.Http.ApiController

    ''' <summary>
    ''' Returns the order history for one customer over the period given by tiempo. Both route
    ''' segments are passed to the DAL as raw strings, so any format checking happens there. A
    ''' Nothing result becomes 404 with a plain message, and any exception becomes a 500 carrying
    ''' the text from Utils.getMessage.
    ''' </summary>
    <HttpGet>
    <Web.Http.Route("api/clientes/histpedidos/{tiempo}/{IdCliente}")>
    Public Function GetHistPedidos(ByVal tiempo As String, ByVal IdCliente As String) As HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Try
            Dim objDL As DALCLientesDistribucion = New DALCLientesDistribucion()
            Dim objHistorialPedidos As HistPedidos = New HistPedidos()
            objHistorialPedidos = objDL.getHistPedidos(tiempo, IdCliente)
            If (objHistorialPedidos IsNot Nothing) Then
                response = Request.CreateResponse(Of Entities.HistPedidos)(HttpStatusCode.OK, objHistorialPedidos)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Historial no Encontrado")
            End If
            Return response
        Catch ex As Exception
            ' HttpResponseException is thrown rather than returned so that Web API sends this
            ' prepared 500 message, with its JSON body and reason phrase, as the reply.
            Dim resp As New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
                .Content = JsonContent.instance(Utils.getMessage(ex)),
                .ReasonPhrase = "Server Error"
            }
            Throw New HttpResponseException(resp)
        End Try
    End Function


    ''' <summary>
    ''' Lists all distribution customers, drops entries with an empty IdCliente and upper-cases
    ''' names before sending the list with 200.
    ''' </summary>
    <HttpGet>
    <Web.Http.Route("api/clientes/distribucion/list/")>
    Public Function GetClientesDistribucion() As HttpResponseMessage

        Dim response As HttpResponseMessage = Nothing
        Dim strUser As String = RequestContext.Principal.Identity.Name
        ' The log file is opened from the FileLogsPath app setting before the Try, so a failure
        ' here is not converted to the 500 response below. The Finally closes it only when IsOpen
        ' reports true.
        Dim objFile As LogFile = New LogFile(System.Configuration.ConfigurationManager.AppSettings("FileLogsPath"))
        Dim current As DateTime = Now
        Try
            Dim objDL As DALCLientesDistribucion = New DALCLientesDistribucion()
            Dim objclientes As List(Of ClientesDistribucion) = New List(Of ClientesDistribucion)()
            objclientes = objDL.listAll()
            ' Keeps only customers whose IdCliente has at least one character: "" is dropped and
            ' "123" is kept. A Nothing list, or a customer whose IdCliente is Nothing, throws here
            ' and ends as a 500.
            objclientes = objclientes.Where(Function(obj) obj.IdCliente.Length > 0).ToList
            For Each v In objclientes
                ' Names are upper-cased in place using the current culture. Nothing names are
                ' skipped, which avoids a NullReferenceException on ToUpper.
                If (v.nombre IsNot Nothing) Then
                    v.nombre = v.nombre.ToUpper
                End If
            Next
            ' After the Where the list is a new List even when it has no items, so an empty result
            ' is returned as 200 with an empty array.
            If (objclientes IsNot Nothing) Then
                response = Request.CreateResponse(Of List(Of ClientesDistribucion))(HttpStatusCode.OK, objclientes)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Clientes No Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            Dim resp As New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
                .Content = JsonContent.instance(Utils.getMessage(ex)),
                .ReasonPhrase = "Server Error"
            }
            Throw New HttpResponseException(resp)
        Finally
            If objFile.IsOpen Then
                objFile.CloseLog()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Lists suppliers from DALCLientes.listProveedores with the same empty-IdCliente filter.
    ''' Unlike the customer lists, it opens no log file and leaves names unchanged.
    ''' </summary>
    <HttpGet>
    <Web.Http.Route("api/clientes/proveedores/list/")>
    Public Function GetProveedores() As HttpResponseMessage

        Dim response As HttpResponseMessage = Nothing

        Dim current As DateTime = Now
        Try
            Dim objDL As DALCLientes = New DALCLientes()
            Dim objclientes As List(Of Clientes) = New List(Of Clientes)()
            objclientes = objDL.listProveedores()
            objclientes = objclientes.Where(Function(obj) obj.IdCliente.Length > 0).ToList
            If (objclientes IsNot Nothing) Then
                response = Request.CreateResponse(Of List(Of Clientes))(HttpStatusCode.OK, objclientes)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Proveedores No Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            Dim resp As New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
                .Content = JsonContent.instance(Utils.getMessage(ex)),
                .ReasonPhrase = "Server Error"
            }
            Throw New HttpResponseException(resp)
        End Try
    End Function

    ''' <summary>
    ''' Lists distribution customers for the branch of the seller identified by the Imei route
    ''' value.
    ''' </summary>
    <HttpGet>
    <Web.Http.Route("api/clientes/distribucion/listfilter/{Imei}")>
    Public Function GetClientesDistribucionFiltro(Imei As String) As HttpResponseMessage

        Dim response As HttpResponseMessage = Nothing
        Dim strUser As String = RequestContext.Principal.Identity.Name
        Dim objFile As LogFile = New LogFile(System.Configuration.ConfigurationManager.AppSettings("FileLogsPath"))
        Dim current As DateTime = Now
        ' The seller lookup runs before the Try, so exceptions there are not converted to the 500
        ' response. If it returns Nothing, reading idSucursal inside the Try throws and the caller
        ' gets a 500.
        Dim objVendedor As Entities.VendedorDistribucion = New DAL.DALVendedorDistribucion().SearchByImei(Imei)
        Try
            Dim objDL As DALCLientesDistribucion = New DALCLientesDistribucion()
            Dim objclientes As List(Of ClientesDistribucion) = New List(Of ClientesDistribucion)()
            ' Only customers of the seller's idSucursal are fetched. The filtering and name
            ' upper-casing then match GetClientesDistribucion.
            objclientes = objDL.listAllFilter(objVendedor.idSucursal)
            objclientes = objclientes.Where(Function(obj) obj.IdCliente.Length > 0).ToList
            For Each v In objclientes
                If (v.nombre IsNot Nothing) Then
                    v.nombre = v.nombre.ToUpper
                End If
            Next
            If (objclientes IsNot Nothing) Then
                response = Request.CreateResponse(Of List(Of ClientesDistribucion))(HttpStatusCode.OK, objclientes)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Clientes No Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            Dim resp As New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
                .Content = JsonContent.instance(Utils.getMessage(ex)),
                .ReasonPhrase = "Server Error"
            }
            Throw New HttpResponseException(resp)
        Finally
            If objFile.IsOpen Then
                objFile.CloseLog()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Lists every customer from DALCLientes with empty IdCliente values removed; names are
    ''' returned unchanged.
    ''' </summary>
    <HttpGet>
    <Web.Http.Route("api/clientes/list/")>
    Public Function GetValues() As HttpResponseMessage

        Dim response As HttpResponseMessage = Nothing
        Dim strUser As String = RequestContext.Principal.Identity.Name
        Dim objFile As LogFile = New LogFile(System.Configuration.ConfigurationManager.AppSettings("FileLogsPath"))
        Dim current As DateTime = Now
        Try
            Dim objDL As DALCLientes = New DALCLientes()
            Dim objclientes As List(Of Clientes) = New List(Of Clientes)()
            objclientes = objDL.listAll()
            objclientes = objclientes.Where(Function(obj) obj.IdCliente.Length > 0).ToList
            If (objclientes IsNot Nothing) Then
                response = Request.CreateResponse(Of List(Of Clientes))(HttpStatusCode.OK, objclientes)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Clientes No Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            Dim resp As New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
                .Content = JsonContent.instance(Utils.getMessage(ex)),
                .ReasonPhrase = "Server Error"
            }
            Throw New HttpResponseException(resp)
        Finally
            If objFile.IsOpen Then
                objFile.CloseLog()
            End If
        End Try
    End Function

    ''' <summary>
    ''' This overload is selected by the extra route segment. It resolves IdVendedor to a seller and
    ''' returns only the customers of that seller's branch.
    ''' </summary>
    <HttpGet>
    <Web.Http.Route("api/clientes/list/{IdVendedor}")>
    Public Function GetValues(IdVendedor As String) As HttpResponseMessage

        Dim response As HttpResponseMessage = Nothing
        Dim strUser As String = RequestContext.Principal.Identity.Name
        Dim objFile As LogFile = New LogFile(System.Configuration.ConfigurationManager.AppSettings("FileLogsPath"))
        Dim current As DateTime = Now
        ' The lookup happens outside the Try, so a DAL failure here is not turned into the 500
        ' response. A Nothing seller makes the idSucursal read below throw, and that is turned
        ' into a 500.
        Dim objVendedor As Entities.Vendedor = New DAL.DALVendedor().SearchByIdVendedor(IdVendedor)
        Try
            Dim objDL As DALCLientes = New DALCLientes()
            Dim objclientes As List(Of Clientes) = New List(Of Clientes)()
            objclientes = objDL.listAllBySucursal(objVendedor.idSucursal)
            objclientes = objclientes.Where(Function(obj) obj.IdCliente.Length > 0).ToList
            If (objclientes IsNot Nothing) Then
                response = Request.CreateResponse(Of List(Of Clientes))(HttpStatusCode.OK, objclientes)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Clientes No Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            Dim resp As New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
                .Content = JsonContent.instance(Utils.getMessage(ex)),
                .ReasonPhrase = "Server Error"
            }
            Throw New HttpResponseException(resp)
        Finally
            If objFile.IsOpen Then
                objFile.CloseLog()
            End If
        End Try
    End Function


    ''' <summary>
    ''' No route or verb attribute is present, so this action is reached through convention routing,
    ''' where the Post name prefix selects HTTP POST.
    ''' </summary>
    Public Function PostValue(objOrder As Entities.ClientesDistribucion) As HttpResponseMessage

        Try
            If ModelState.IsValid Then
                Dim objDL As DALCLientes = New DALCLientes()
                Dim objcliente As Entities.ClientesDistribucion = New Entities.ClientesDistribucion()
                Dim response As HttpResponseMessage
                ' The posted object itself is modified and saved. Its status is forced to Active
                ' before the existence check.
                objcliente = objOrder
                objcliente.StatusType = Entities.Enumerator.StatusType.Active
                Dim valor As Int64 = 0L
                ' Existence is checked by the customer's IdCliente through searchByNit. This call
                ' sits outside the inner Try, so its failure reaches the outer Catch and becomes a
                ' 404 with the exception message.
                Dim obj As Clientes = objDL.searchByNit(objcliente.IdCliente)
                Try

                    ' A record returned with IdCliente Nothing counts as absent, so the customer
                    ' is saved with type CLIENTE.
                    If obj Is Nothing OrElse obj.IdCliente Is Nothing Then
                        objcliente.IdTipoCliente = "CLIENTE"
                        objDL.Save(objcliente)
                        valor = 1
                        response = Request.CreateResponse(Of String)(HttpStatusCode.Created, valor.ToString)
                        ' The Location header is built from the route named DefaultApi with id 1,
                        ' not from any key of the saved row.
                        response.Headers.Location = New Uri(Url.Link("DefaultApi", New With {Key .id = valor}))
                        Return response
                    Else
                        ' An existing customer is not saved again, yet the reply is the same 201
                        ' with body "1", since the Integer 1 is passed where a String is expected.
                        ' Callers therefore see creation and an existing record alike.
                        response = Request.CreateResponse(Of String)(HttpStatusCode.Created, 1)
                        response.Headers.Location = New Uri(Url.Link("DefaultApi", New With {Key .id = 1}))
                        Return response
                    End If

                Catch ex As Exception
                    ' Any failure while saving is reported as 400 with the same model-invalid
                    ' message used for failed validation, not as a server error.
                    response = New HttpResponseMessage(HttpStatusCode.BadRequest)
                    response.Content = JsonContent.instance(String.Format("Modelo no valido"))
                    response.ReasonPhrase = "Not Valid"
                    Throw New HttpResponseException(response)
                End Try
            Else
                Dim response As HttpResponseMessage
                response = New HttpResponseMessage(HttpStatusCode.BadRequest)
                response.Content = JsonContent.instance(String.Format("Modelo no valido"))
                response.ReasonPhrase = "Not Valid"
                Throw New HttpResponseException(response)
            End If
        Catch ex As HttpResponseException
            Throw
        Catch ex As Exception
            ' Any other exception, such as one from searchByNit, becomes 404 Not Found with the
            ' raw exception message as the body.
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.NotFound) With
            {
            .Content = JsonContent.instance(ex.Message),
            .ReasonPhrase = "Not Found"
            })
        End Try

    End Function

    ''' <summary>
    ''' Updates a distribution customer through DALCLientesDistribucion.UpdateClientes and answers
    ''' 201 with body "1" on success. No existence check is made first.
    ''' </summary>
    <HttpPost>
    <Web.Http.Route("api/clientes/actualizar/")>
    Public Function ActualizarCliente(objOrder As Entities.ClientesDistribucion) As HttpResponseMessage

        Try
            If ModelState.IsValid Then

                Dim objDL As DALCLientesDistribucion = New DALCLientesDistribucion()
                Dim id As Object
                Try
                    objDL.UpdateClientes(objOrder)
                    id = 1
                    Dim response As HttpResponseMessage = Request.CreateResponse(Of String)(HttpStatusCode.Created, id.ToString())
                    ' Location is the absolute request URL with "/" and the id 1 appended.
                    response.Headers.Location = New Uri(Request.RequestUri.AbsoluteUri & "/" & id.ToString())
                    Return response
                Catch ex As Exception
                    Dim response As HttpResponseMessage
                    response = New HttpResponseMessage(HttpStatusCode.BadRequest)
                    response.Content = JsonContent.instance(String.Format("Modelo no valido"))
                    response.ReasonPhrase = "Not Valid"
                    Throw New HttpResponseException(response)
                End Try
            Else
                Dim response As HttpResponseMessage
                response = New HttpResponseMessage(HttpStatusCode.BadRequest)
                response.Content = JsonContent.instance(String.Format("Modelo no valido"))
                response.ReasonPhrase = "Not Valid"
                Throw New HttpResponseException(response)
            End If
        Catch ex As HttpResponseException
            Throw
        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.NotFound) With
            {
            .Content = JsonContent.instance(ex.Message),
            .ReasonPhrase = "Not Found"
            })
        End Try
    End Function

    ''' <summary>
    ''' Inserts a plain customer without a price list. The reply body tells the caller the outcome:
    ''' 1 when the customer was inserted, 2 when a customer with that IdCliente already exists.
    ''' </summary>
    <HttpPost>
    <Web.Http.Route("api/clientes/insert/")>
    Public Function InsertClienteNormal(objOrder As Entities.Clientes) As HttpResponseMessage

        Try
            If ModelState.IsValid Then
                Dim objDL As DALCLientes = New DALCLientes()
                Dim objcliente As Entities.Clientes = New Entities.Clientes()
                Dim response As HttpResponseMessage
                objcliente = objOrder
                objcliente.StatusType = Entities.Enumerator.StatusType.Active
                Dim valor As Int64 = 0L
                Dim obj As Clientes = objDL.searchByNit(objcliente.IdCliente)
                Try
                    ' Unlike PostValue, any non-Nothing result counts as existing, even one whose
                    ' IdCliente is Nothing.
                    If obj Is Nothing Then
                        objcliente.IdTipoCliente = "CLIENTE"
                        objDL.SaveWithOutPriceList(objcliente)
                        valor = 1
                        response = Request.CreateResponse(Of String)(HttpStatusCode.Created, valor.ToString)
                        ' Location appends the outcome code to the request URL. For example, a new
                        ' insert adds "/1" and an existing customer adds "/2".
                        response.Headers.Location = New Uri(Request.RequestUri.AbsoluteUri + "/" + valor.ToString)
                        Return response
                    Else
                        valor = 2L
                        response = Request.CreateResponse(Of String)(HttpStatusCode.Created, valor.ToString)
                        response.Headers.Location = New Uri(Request.RequestUri.AbsoluteUri + "/" + valor.ToString)
                        Return response
                    End If

                Catch ex As Exception
                    response = New HttpResponseMessage(HttpStatusCode.BadRequest)
                    response.Content = JsonContent.instance(String.Format("Modelo no valido"))
                    response.ReasonPhrase = "Not Valid"
                    Throw New HttpResponseException(response)
                End Try
            Else
                Dim response As HttpResponseMessage
                response = New HttpResponseMessage(HttpStatusCode.BadRequest)
                response.Content = JsonContent.instance(String.Format("Modelo no valido"))
                response.ReasonPhrase = "Not Valid"
                Throw New HttpResponseException(response)
            End If
        Catch ex As HttpResponseException
            Throw
        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.NotFound) With
            {
            .Content = JsonContent.instance(ex.Message),
            .ReasonPhrase = "Not Found"
            })
        End Try
    End Function

    ''' <summary>
    ''' Updates the customer's position from the request body. The reply is 202 Accepted carrying
    ''' the posted IdTablaPrecio as a string.
    ''' </summary>
    <HttpPut>
    <Web.Http.Route("api/clientes/actualizarposicion/{id}")>
    Public Function PutActualizar(id As String, objCliente As Entities.Clientes) As HttpResponseMessage
        Try
            If Me.ModelState.IsValid Then
                Dim objDL As DALCLientes = New DALCLientes()
                Dim response As HttpResponseMessage
                Try
                    objDL.UpdateClientePosicion(objCliente)
                    response = Request.CreateResponse(Of String)(HttpStatusCode.Accepted, objCliente.IdTablaPrecio)
                    Return response
                Catch ex As Exception
                    ' DAL failures become 400 with the generic model-invalid text, so callers
                    ' cannot tell them apart from a validation failure.
                    response = New HttpResponseMessage(HttpStatusCode.BadRequest)
                    response.Content = JsonContent.instance(String.Format("Modelo no valido"))
                    response.ReasonPhrase = "Not Valid"
                    Throw New HttpResponseException(response)
                End Try
            Else
                Dim response As HttpResponseMessage
                response = New HttpResponseMessage(HttpStatusCode.BadRequest)
                response.Content = JsonContent.instance(String.Format("Modelo no valido"))
                response.ReasonPhrase = "Not Valid"
                Throw New HttpResponseException(response)
            End If
        Catch ex As HttpResponseException
            Throw
        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.NotFound) With
            {
            .Content = JsonContent.instance(ex.Message),
            .ReasonPhrase = "Not Found"
            })
        End Try
    End Function
End Class
