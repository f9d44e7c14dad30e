''' <summary>
''' The Precio of one product under an IdTipo, a price list and a warehouse.
''' </summary>
Public Class ListaPrecioProducto
    Public Property IdTipo As Integer
    Public Property IdLista As Integer
    Public Property IdProducto As String
    Public Property IdAlmacen As Integer
    Public Property Precio As Decimal
End Class
