''' <summary>
''' A line of a PedidoFood: a ProductLocal with a numeric IdProducto, its Cantidad, Precio, SubTotal
''' and Descripcion, and the Save action in StatusType.
''' </summary>
Public Class detPedidoFood
    Public Property IdDetalle As Long
    Public Property IdPedido As Long
    Public Property IdProducto As Integer
    Public Property Cantidad As Decimal
    Public Property Precio As Decimal
    Public Property SubTotal As Decimal
    Public Property Descripcion As String
    Public Property StatusType As Enumerator.StatusType
    Public Property Product As ProductLocal
End Class
