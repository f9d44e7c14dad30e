Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports Entities
Imports DAL

''' <summary>
''' Web API controller for stock transfers. It lists a seller's transfers with their detail lines,
''' inserts a transfer sent from the mobile, and saves one as approved.
''' </summary>
Public Class TraspasoController
    Inherits ApiController

    ' GET api/traspaso/list/{IdVendedor}
    <HttpGet> _
    <Route("api/traspaso/list/{IdVendedor}")>
    Public Function GetValues(ByVal IdVendedor As String) As HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Try
            'Search for vendedor parameters
            Dim objParametro As ParametroMobil = New DALParametroMobil().searchByIdVendedor(IdVendedor)

            Dim cDalT As New DALTraspaso
            Dim cDalDetT As New DALDetTraspaso
            Dim traspasos As New List(Of Traspaso)
            Dim collection As New List(Of Traspaso)

            ' Transfers are filtered by the seller's sales store (IdAlmacenV), not the principal
            ' store.
            traspasos = cDalT.ListByAlmacen(objParametro.IdVendedor, objParametro.IdAlmacenV)
            ' Each transfer's detail lines are loaded with one query per transfer, so 3 transfers
            ' cost 4 queries in all. This must finish before the response is built so that the
            ' serialized transfers carry their lines.
            For Each objT As Traspaso In traspasos
                objT.collectionDetTraspaso = cDalDetT.ListByIdTraspaso(objT.IdTraspaso)
            Next
            If (Not traspasos Is Nothing) Then
                response = Request.CreateResponse(Of List(Of Traspaso))(HttpStatusCode.OK, traspasos)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Traspaso No Encontrado.!")
            End If
            Return response
        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        End Try
    End Function

    ' POST api/traspaso
    Public Function PostValue(ByVal objOrder As Traspaso) As HttpResponseMessage
        Try

            ' ModelState reflects binding and validation of the posted Traspaso. If it is not
            ' valid, the code skips to the 400 reply in the Else branch.
            If ModelState.IsValid Then

                Dim cDal As New DALTraspaso
				Dim obj As New Traspaso
				Dim cDalDetT As New DALDetTraspaso

                ' From here obj refers to the posted object itself, so the status and Descripcion
                ' set below change the request's own Traspaso.
                obj = objOrder
                obj.StatusType = Enumerator.StatusType.INSERTED
                Dim iIdTraspaso As Long = 0

                Try
                    Dim companyDal As New DALCompany
                    Dim vendedorDal As New DALVendedor
                    ' The Company record is passed to the header insert and to every detail
                    ' insert.
                    Dim company As Company = companyDal.searchAllofDefault(1)

                    'Agrega Referencia del pedido
                    obj.Descripcion = "Traspaso desde Movil"

                    ' The header and all detail rows commit together. If any insert throws before
                    ' Complete, disposing the scope rolls back the whole transfer, as long as the
                    ' DAL connections enlist in the ambient transaction.
                    Using scope As New Transactions.TransactionScope()
                        cDal.InsertTraspasoEditorial(obj, company)
                        ' The new id is read from obj after the header insert, and obj is passed
                        ' to each detail insert.
                        iIdTraspaso = obj.IdTraspaso

                        For Each objDet As DetailTraspaso In obj.collectionDetTraspaso
                            cDalDetT.InsertDetTraspasoEditorial(obj, objDet, company)
                        Next
                        ' Complete is reached only after every detail row is inserted, so a
                        ' partial transfer is never committed.
                        scope.Complete()
                    End Using

                    'Return Response with Status Code
                    Dim response As HttpResponseMessage = Request.CreateResponse(Of String)(HttpStatusCode.Created, iIdTraspaso)
                    ' The Location header is built from the route named DefaultApi with the new
                    ' id.
                    response.Headers.Location = New Uri(Url.Link("DefaultApi", New With {
                             .id = iIdTraspaso
                         }))
                    Return response

                Catch ex As Exception
                    ' Any failure while inserting, including database errors, is reported to the
                    ' client as 400 "Modelo no valido".
                    Dim resp As New HttpResponseMessage(HttpStatusCode.BadRequest)
                    resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                    resp.ReasonPhrase = "Not Valid"
                    Throw New HttpResponseException(resp)
                End Try

            Else
                Dim resp As New HttpResponseMessage(HttpStatusCode.BadRequest)
                resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                resp.ReasonPhrase = "Not Valid"
                Throw New HttpResponseException(resp)
            End If


        Catch ex As HttpResponseException
            ' HttpResponseExceptions are rethrown unchanged so the outer handler does not rewrap a
            ' 400 as a 404.
            Throw
        Catch ex As Exception
            ' Any other exception becomes 404 with the raw exception message.
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.NotFound) With {.Content = JsonContent.instance(ex.Message), .ReasonPhrase = "Not Found"})
        End Try
    End Function

    ' PUT api/traspaso/5
    Public Function PutValue(ByVal id As Long, ByVal detPed As Traspaso) As HttpResponseMessage
        Try
            If ModelState.IsValid Then
                Dim dal As New DALTraspaso
                Dim cTras As Traspaso = detPed
                ' The status is set to APPROVED before Save. The route id is not read, and the
                ' transfer's own IdTraspaso is used for the reply and the Location header.
                cTras.StatusType = Enumerator.StatusType.APPROVED
                Try
                    ' Save runs without a TransactionScope. A failure here is turned into 400 in
                    ' the catch below.
                    dal.Save(cTras)
                    Dim response As HttpResponseMessage = Request.CreateResponse(Of String)(HttpStatusCode.Accepted, cTras.IdTraspaso)
                    response.Headers.Location = New Uri(Url.Link("DefaultApi", New With {
                             .id = cTras.IdTraspaso
                         }))
                    Return response

                Catch ex As Exception
                    Dim resp As New HttpResponseMessage(HttpStatusCode.BadRequest)
                    resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                    resp.ReasonPhrase = "Not Valid"
                    Throw New HttpResponseException(resp)
                End Try

            Else
                Dim resp As New HttpResponseMessage(HttpStatusCode.BadRequest)
                resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                resp.ReasonPhrase = "Not Valid"
                Throw New HttpResponseException(resp)
            End If


        Catch ex As HttpResponseException
            ' This rethrows the 400 built above so the catch below does not turn it into 404.
            Throw
        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.NotFound) With {.Content = JsonContent.instance(ex.Message), .ReasonPhrase = "Not Found"})
        End Try
    End Function

End Class
