Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports Entities
Imports DAL

''' <summary>
''' Web API controller for a mobile seller's stock; each action first loads the seller's
''' ParametroMobil record and then queries DALStock with the stores it names.
''' </summary>
Public Class StockController
    Inherits ApiController

    ' GET api/stock/disponible/{IdVendedor}
    <HttpGet> _
    <Route("api/stock/disponible/{IdVendedor}")> _
    Public Function GetDisponibilidad(ByVal IdVendedor As String) As HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Try
            'Search for vendedor parameters
            Dim objParametro As ParametroMobil = New DALParametroMobil().searchByIdVendedor(IdVendedor)

            Dim dal As New DALStock
            ' The list created here is replaced by the DAL result, which is read by the seller id
            ' alone, with no store argument.
            Dim collection As New List(Of Stock)
            'Search by Almacen
            collection = dal.ListByAlmacen(objParametro.IdVendedor)

            ' The Nothing check guards the Count and Sum calls. No rows and a total of zero or
            ' less both give 404, but with different messages, so the client can tell them apart.
            If (Not collection Is Nothing AndAlso collection.Count > 0) Then
                ' The total is the sum of every row's stock. For example, rows of 5, -2 and 0 give
                ' 3, which is sent back as a bare Double with 200.
                Dim totStock As Double = collection.Select(Function(obj) obj.stock).Sum()
                If totStock > 0 Then
                    response = Request.CreateResponse(Of Double)(HttpStatusCode.OK, totStock)
                Else
                    response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Sin Stock Disponible.!")
                End If
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Stock No Encontrado.!")
            End If

            Return response
        Catch ex As Exception
            ' Any failure becomes a 500 whose body is the text from Utils.getMessage. That
            ' includes a parameter lookup that returns Nothing, which throws when IdVendedor is
            ' read.
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        End Try

    End Function

    ' GET api/stock/list/{IdVendedor}
    <HttpGet> _
    <Route("api/stock/list/{IdVendedor}")> _
    Public Function GetValues(ByVal IdVendedor As String) As HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        ' The route value is passed to searchByImei, not searchByIdVendedor, so the seller id used
        ' below comes from the record found.
        Try
            'Search for imei
            Dim objParametro As ParametroMobil = New DALParametroMobil().searchByImei(IdVendedor)

            Dim dal As New DALStock
            Dim collection As New List(Of Stock)
            Dim collectionStockV As New List(Of Stock)
            'Search by Almacen
            If objParametro.IdAlmacenP = objParametro.IdAlmacenV Then
                ' When the principal and sales stores are the same store, it is queried only once,
                ' so its rows are not listed twice.
                collection = dal.ListByAlmacen(objParametro.IdVendedor, objParametro.IdAlmacenP)
            Else
                collection = dal.ListByAlmacen(objParametro.IdVendedor, objParametro.IdAlmacenP)
                ' Rows for the sales store come from a separate DAL method and are appended after
                ' the principal store's rows, so one product can appear once per store.
                collectionStockV = dal.ListByAlmacenVenta(objParametro.IdVendedor, objParametro.IdAlmacenV)
                If Not collectionStockV Is Nothing Then
                    collection.AddRange(collectionStockV)
                End If
            End If

            ' Rows without IdProducto are dropped. For example, 3 rows with one Nothing IdProducto
            ' return 2.
            collection = collection.Where(Function(obj) obj.IdProducto IsNot Nothing).ToList()

            If (Not collection Is Nothing) Then
                ' An empty list is still answered with 200 and an empty JSON array.
                response = Request.CreateResponse(Of List(Of Stock))(HttpStatusCode.OK, collection)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Stock No Encontrado.!")
            End If

            Return response
        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        End Try

    End Function

End Class
