Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports System.Web.Http.ModelBinding
Imports Entities
Imports DAL

''' <summary>
''' Receives an inventory count from a mobile device and stores the header and all its detail lines
''' in one transaction.
''' </summary>
Public Class InventarioMobilController
    Inherits System.Web.Http.ApiController

    ''' <summary>
    ''' Web API routes POST requests here because of the "Post" name prefix, since the method has no
    ''' verb attribute.
    ''' </summary>
    Public Function PostValue(ByVal objOrder As Entities.InventarioMobil) As HttpResponseMessage
        Try
            If Me.ModelState.IsValid Then
                Dim dal = New DALInventarioMobil()
                Dim OrderToSave = New Entities.InventarioMobil()
                Dim objDetail = New DALDetInventarioMobil()
                OrderToSave = objOrder
                ' OrderToSave is the posted object itself, so the status and Estado set here
                ' overwrite whatever the client sent.
                OrderToSave.StatusType = Entities.Enumerator.StatusType.InProcess

                Dim intid As Long = 0
                OrderToSave.Estado = 1
                Try
                    ' If any Save throws, Complete is never reached, and disposing the scope rolls
                    ' back the header and every line already written.
                    Using scope As New Transactions.TransactionScope()
                        Call dal.Save(OrderToSave)
                        ' The header id is read back from the entity after Save, and each detail
                        ' line is linked to it through IdRegistro.
                        intid = OrderToSave.IdInventario

                        For Each itemdetail As Entities.DetInventarioMobil In OrderToSave.lstDetailInventarioMobil
                            itemdetail.IdRegistro = intid
                            itemdetail.StatusType = Entities.Enumerator.StatusType.InProcess
                            ' Pos1 through Pos5 are forced to 1 on every line, whatever values
                            ' were posted.
                            itemdetail.Pos1 = 1
                            itemdetail.Pos2 = 1
                            itemdetail.Pos3 = 1
                            itemdetail.Pos4 = 1
                            itemdetail.Pos5 = 1
                            objDetail.Save(itemdetail)
                        Next
                        scope.Complete()
                    End Using
                    Dim response As HttpResponseMessage = Request.CreateResponse(Of String)(HttpStatusCode.Created,
                                      CStr(intid))
                    ' Location points at the DefaultApi route with the new id, and the body
                    ' carries the same id as text.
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
