Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports System.Web.Http.ModelBinding
Imports Entities
Imports DAL

''' <summary>
''' Stores a proforma sent by a mobile seller. It fills in the company and warehouse on the server,
''' then writes the header and its lines in one transaction.
''' </summary>
Public Class ProformasController
    Inherits System.Web.Http.ApiController

    ''' <summary>
    ''' POST by naming convention. On success it answers 201 with the new IdProforma as body text
    ''' and in the Location header.
    ''' </summary>
    Public Function PostValue(ByVal objOrder As Entities.Proformas) As HttpResponseMessage
        Try
            If Me.ModelState.IsValid Then
                Dim dal = New DALProformas()
                Dim OrderToSave = New Entities.Proformas()
                Dim objDetail = New DALDetProformas()
                OrderToSave = objOrder
                OrderToSave.StatusType = Entities.Enumerator.StatusType.InProcess

                Dim intid As Long = 0
                Try
                    'agregamos empresa y almacen desconocido, no lleva por que es prolforma
                    Dim objDalEmpresa = New DALCompany()
                    Dim objDalParam = New DALParametroMobil()
                    ' The company is always the one returned by searchAllofDefault(1), whatever
                    ' the client posted.
                    Dim objEmpresa As Entities.Company = objDalEmpresa.searchAllofDefault(1)
                    OrderToSave.IdEmpresa = objEmpresa.IdEmpresa
                    ' The warehouse is IdAlmacenP from the ParametroMobil row of the posted
                    ' IdVendedor. Both lookups run before the transaction opens, and a failure in
                    ' either is caught below as a 400.
                    Dim objParam = objDalParam.searchByIdVendedor(OrderToSave.IdVendedor)
                    OrderToSave.IdAlmacen = objParam.IdAlmacenP

                    ' Header and lines share one TransactionScope, so an exception before Complete
                    ' leaves nothing committed and no header is kept without its lines.
                    Using scope As New Transactions.TransactionScope()
                        Call dal.Save(OrderToSave)
                        intid = OrderToSave.IdProforma

                        For Each itemdetail As Entities.DetProformas In OrderToSave.collectionDetProforma
                            ' Each line is linked to the header through the IdProforma that Save
                            ' set on the entity.
                            itemdetail.IdProforma = intid
                            itemdetail.StatusType = Entities.Enumerator.StatusType.InProcess
                            objDetail.Save(itemdetail)
                        Next
                        scope.Complete()
                    End Using
                    Dim response As HttpResponseMessage = Request.CreateResponse(Of String)(HttpStatusCode.Created,
                                      CStr(intid))
                    response.Headers.Location = New Uri(Url.Link("DefaultApi", New With {.id = intid}))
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
