Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports System.Web.Http.ModelBinding
Imports Entities
Imports DAL
Imports System.Web.Http.Controllers


''' <summary>
''' Read-only controller that returns local invoices, all of them or within a date range, each with
''' its detail lines and the product of each line attached. It also returns daily sales counts.
''' </summary>
Public Class FacturaLocalController
    Inherits System.Web.Http.ApiController
    ''' <summary>
    ''' Builds the full invoice graph with one query for the headers, one per invoice for its lines
    ''' and one per line for its product. For example, 10 invoices of 3 lines each cost 1 + 10 + 30
    ''' = 41 DAL calls, so response time grows with the number of lines.
    ''' </summary>
    <HttpGet>
    Public Function GetValues() As HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Dim name As String = ""
        Dim fechainit As Date = Now
        Try
            ' The three DAL objects are created once per request and reused for every lookup in
            ' the loops below.
            Dim objDal As New DALFacturaLocal()
            Dim objDalDetFacturaLocal As New DALDetFacturaLocal()
            Dim objDalProductoLocal As New DALProductLocal()
            'BUSCAMOS LAS FACTURAS
            Dim lstFacturas As List(Of Entities.FacturaLocal) = objDal.ListAll
            ' Invoices are changed in place: each header's collectionDetFacturasLocal is replaced
            ' with its freshly loaded lines before the list is serialized.
            For Each item As Entities.FacturaLocal In lstFacturas
                Dim lstDetFacturaLocal As New List(Of Entities.DetFacturaLocal)
                'BUSCAMOS EL DETALLE DE CADA FACTURA
                lstDetFacturaLocal = objDalDetFacturaLocal.ListAllByFactura(item.IdFactura)
                'BUSCAMOS EL DETALLE DE CADA PRODUCTO DE CADA FACTURA
                For Each item1 As Entities.DetFacturaLocal In lstDetFacturaLocal
                    ' The product is stored on the detail entity itself, so it is serialized
                    ' nested inside each line of the response.
                    item1.ProductLocal = objDalProductoLocal.SearchById(item1.IdProducto)
                Next
                'ASIGNAMOS LAS FACTURA AL ENCABEZADO
                item.collectionDetFacturasLocal = lstDetFacturaLocal
            Next

            ' Only Nothing from the DAL gives 404. An empty list still returns 200 with an empty
            ' JSON array.
            If lstFacturas IsNot Nothing Then
                response = Me.Request.CreateResponse(Of List(Of Entities.FacturaLocal))(HttpStatusCode.OK, lstFacturas)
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
        End Try
    End Function

    'api/facturalocal/listByDate/{initDate}/{finalDate}
    <HttpGet, Route("api/facturalocal/listByDate/{initDate}/{finalDate}")>
    Public Function GetValuesByDate(ByVal initDate As String, ByVal finalDate As String) As HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Dim name As String = ""
        Dim fechainit As Date = Now
        Try
            Dim objDal As New DALFacturaLocal()
            Dim objDalDetFacturaLocal As New DALDetFacturaLocal()
            Dim objDalProductoLocal As New DALProductLocal()
            'BUSCAMOS LAS FACTURAS
            Dim lstFacturas As List(Of Entities.FacturaLocal)
            ' Both dates reach ListAllByDate as the raw route strings, so their format is whatever
            ' that DAL method accepts. Because they are route segments, neither can contain '/'.
            lstFacturas = objDal.ListAllByDate(initDate, finalDate)

            ' Same enrichment as GetValues: one detail query per invoice and one product lookup
            ' per line, applied only to the invoices in the range.
            For Each item As Entities.FacturaLocal In lstFacturas
                Dim lstDetFacturaLocal As New List(Of Entities.DetFacturaLocal)
                'BUSCAMOS EL DETALLE DE CADA FACTURA
                lstDetFacturaLocal = objDalDetFacturaLocal.ListAllByFactura(item.IdFactura)
                'BUSCAMOS EL DETALLE DE CADA PRODUCTO DE CADA FACTURA
                For Each item1 As Entities.DetFacturaLocal In lstDetFacturaLocal
                    item1.ProductLocal = objDalProductoLocal.SearchById(item1.IdProducto)
                Next
                'ASIGNAMOS LAS FACTURA AL ENCABEZADO
                item.collectionDetFacturasLocal = lstDetFacturaLocal
            Next

            If lstFacturas IsNot Nothing Then
                response = Me.Request.CreateResponse(Of List(Of Entities.FacturaLocal))(HttpStatusCode.OK, lstFacturas)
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
        End Try
    End Function


    'api/facturalocal/VentasByDate/{initDate}/{finalDate}
    'traer de la tabla de FacturasLocales en el movil las ventas del dia
    <HttpGet, Route("api/facturalocal/VentasByDate/{initDate}/{finalDate}")>
    Public Function GetVentasByDate(ByVal initDate As String, ByVal finalDate As String) As HttpResponseMessage
        ' Unlike the two invoice actions, this returns the CantVentas rows from a single
        ' GetVentasByDate call, with no per-row lookups.
        Dim response As HttpResponseMessage = Nothing
        Dim name As String = ""
        Dim fechainit As Date = Now
        Try
            Dim objDal As New DALFacturaLocal()
            'BUSCAMOS LAS Ventas por dia
            Dim lstVentas As List(Of Entities.CantVentas) = objDal.GetVentasByDate(initDate, finalDate)

            ' 404 only when the DAL returns Nothing. An empty result is a 200 with an empty array.
            If lstVentas IsNot Nothing Then
                response = Me.Request.CreateResponse(Of List(Of Entities.CantVentas))(HttpStatusCode.OK, lstVentas)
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
        End Try
    End Function


End Class
