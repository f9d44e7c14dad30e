''' <summary>
''' The stock of a product in a warehouse, with its Descripcion, held as a Double.
''' </summary>
Public Class Stock
    Public Property IdAlmacen As Integer
    Public Property IdProducto As String
    Public Property Descripcion As String
    Public Property stock As Double
End Class
