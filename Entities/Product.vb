''' <summary>
''' A product with a string IdProducto, its Descripcion and its Precio.
''' </summary>
Public Class Product
    Public Property IdProducto As String
    Public Property Descripcion As String
    Public Property Precio As Decimal
End Class
