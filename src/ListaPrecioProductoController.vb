Imports DAL
Imports Entities
Imports System.Web.Http
Imports System.Net
Imports System.Net.Http
Imports System.Configuration
Public Class ListaPrecioProductoController
    Inherits ApiController

    ''' <summary>
    ''' This method has no HttpGet attribute and is selected for GET through Web API's "Get" name
    ''' prefix convention. Only a Nothing list gives a 404; an empty list is a 200.
    ''' </summary>
    Function GetValues() As System.Net.Http.HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Dim login As String = RequestContext.Principal.Identity.Name
        Try
            Dim daoListaPrecioProducto As New DAL.DALListaPrecioProducto
            Dim listlistaPrecioProducto As List(Of ListaPrecioProducto) = daoListaPrecioProducto.listAll()
            If listlistaPrecioProducto IsNot Nothing Then
                response = Request.CreateResponse(HttpStatusCode.OK, listlistaPrecioProducto)
            Else
                response = Request.CreateResponse(HttpStatusCode.NotFound, "Lista de Precio no Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        End Try
    End Function
    <HttpGet()> <Route("api/listaprecioproducto/{imei}")>
    Function GetListasPorAlmacen(imei As String) As System.Net.Http.HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Dim login As String = RequestContext.Principal.Identity.Name
        Try
            ' The mobile parameters found for the imei supply two warehouse ids, IdAlmacenP and
            ' IdAlmacenV, and the price lists are drawn from these warehouses.
            Dim client As Entities.ParametroMobil = New DAL.DALParametroMobil().searchByImei(imei)
            Dim daoListaPrecio As New DALListaPrecioProducto()
            Dim list1 As New List(Of ListaPrecioProducto)
            Dim list2 As New List(Of ListaPrecioProducto)
            ' When both ids are equal, the warehouse is queried once so its rows are not repeated.
            ' For example, P=3 and V=3 return warehouse 3's lists once. P=3 and V=5 return
            ' warehouse 3's lists followed by warehouse 5's.
            If client.IdAlmacenP = client.IdAlmacenV Then
                list1 = daoListaPrecio.listAllByIdAlmacen(client.IdAlmacenP)
            Else
                list1 = daoListaPrecio.listAllByIdAlmacen(client.IdAlmacenP)
                list2 = daoListaPrecio.listAllByIdAlmacen(client.IdAlmacenV)
                ' A Nothing second result is skipped, so the first warehouse's lists are returned
                ' alone.
                If list2 IsNot Nothing Then
                    list1.AddRange(list2)
                End If
            End If
            Dim MilistlistaPrecioProducto As List(Of ListaPrecioProducto) = list1
            ' Only a Nothing result gives a 404; an empty list is a 200.
            If MilistlistaPrecioProducto IsNot Nothing Then
                response = Request.CreateResponse(HttpStatusCode.OK, MilistlistaPrecioProducto)
            Else
                response = Request.CreateResponse(HttpStatusCode.NotFound, "Lista de Precio no Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        End Try
    End Function

    ''' <summary>
    ''' The integer is used as a product id for DALProduct.SearchById. The response therefore
    ''' carries a Product, or a 404 when none is found.
    ''' </summary>
    Function GetValue(ByVal intLista As Integer) As System.Net.Http.HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Dim login As String = RequestContext.Principal.Identity.Name
        Dim log As LogFile = New LogFile(ConfigurationManager.AppSettings("FileLogsPath"))
        Dim TimeInitRequest As Date = Now
        ' SearchById takes text, so the number is converted first; for example, 42 becomes "42".
        Dim Id As String = CStr(intLista)
        Try
            Dim daoproduct As New DAL.DALProduct
            Dim mproduct As New Entities.Product
            mproduct = daoproduct.SearchById(Id)
            If mproduct IsNot Nothing Then
                response = Request.CreateResponse(HttpStatusCode.OK, mproduct)
            Else
                response = Request.CreateResponse(HttpStatusCode.NotFound, "Producto No Encontrado.!")
            End If
            Return response
        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        Finally
            If log.IsOpen Then log.CloseLog()
        End Try
    End Function

End Class
