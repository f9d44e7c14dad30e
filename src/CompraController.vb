' Accepts a purchase with its detail lines and stores the header and every detail row in one
' transaction. On success it answers 201 with the new purchase ID. The default company's IdEmpresa
' fills the header and each detail row, and each detail takes the ID that the header insert left
' on objCompra. An invalid model, or any failure in the save path, becomes a 400 response, and
' other exceptions become a 404 response.
Imports Entities
Imports DAL
Imports System
Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports System.Web.Http.Routing
Imports System.Web.Http.Description
Imports System.Security.Principal
Imports System.Web


Public Class CompraController
    Inherits ApiController

    Public Function PostValue(ByVal objCompra As Compras) As HttpResponseMessage
        Try
            If (ModelState.IsValid) Then
                Dim _Compra As New DALCompra
                Dim _CompraDetalle As New DALDetCompra
                ' Every new purchase starts Active, whatever value the client sent.
                objCompra.StatusType = Enumerator.StatusType.Active

                Dim id As Long = 0
                Try

                    Dim DALCompany As New DALCompany
                    Dim DALVendedor As New DALVendedor
                    Dim entityCompany As Entities.Company
                    ' The company is fetched before the transaction opens, so it is read outside
                    ' the scope that covers the inserts.
                    entityCompany = DALCompany.searchAllofDefault(1)

                    objCompra.IdEmpresa = entityCompany.IdEmpresa

                    ' The header and detail inserts commit together only if Complete is reached.
                    ' If any insert throws, the scope is disposed without Complete and all of its
                    ' inserts are rolled back.
                    Using scope As New Transactions.TransactionScope()
                        _Compra.Insert(objCompra)
                        ' This is read after Insert, so the header insert must already have set
                        ' IdCompra before the detail rows copy it.
                        id = objCompra.IdCompra

                        ' Guardo el detalle
                        For Each obj As DetailCompras In objCompra.lstCompraDetail
                            obj.IdCompra = id
                            obj.IdEmpresa = entityCompany.IdEmpresa
                            obj.IdSucursal = objCompra.IdUsuario ' codigo de Vendedor
                            objCompra.IdAlmacen = objCompra.IdAlmacen
                            _CompraDetalle.Insert(obj)
                        Next
                        scope.Complete()
                    End Using

                    ' The Long id is sent as the string body. The Location header is built from
                    ' the DefaultApi route with that id.
                    Dim response = Request.CreateResponse(Of String)(HttpStatusCode.Created, id)
                    response.Headers.Location = New Uri(Url.Link("DefaultApi", New With {.id = id}))
                    Return response
                Catch ex As Exception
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
