''' <summary>
''' One line held in PedidoMovil.collectionDetPedidosMobil: a product with its IdTipo, Cantidad,
''' Peso, Precio and SubTotal, and the Save action in StatusType. The Product and
''' ListaPrecioProducto in product and priceListProduct are carried alongside it.
''' </summary>
Public Class DetPedidoMovil
    Public Property IdDetalle As Long
    Public Property IdPedido As Long
    Public Property IdProducto As String
    Public Property IdTipo As Integer
    Public Property Cantidad As Decimal
    Public Property Peso As Decimal
    Public Property Precio As Decimal
    Public Property SubTotal As Decimal
    Public Property StatusType As Enumerator.StatusType
    Public Property product As Product
    Public Property priceListProduct As ListaPrecioProducto
End Class
