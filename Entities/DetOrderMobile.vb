''' <summary>
''' One line held in OrderMobile.collectionDetailOrder: a product, its Cantidad and Precio, and the
''' Save action in StatusType.
''' </summary>
Public Class DetOrderMobile
    Public Property IdDetalle As Long
    Public Property IdPedido As Long
    Public Property IdProducto As String
    Public Property Cantidad As Decimal
    Public Property Precio As Decimal
    Public Property StatusType As Enumerator.StatusType
End Class
