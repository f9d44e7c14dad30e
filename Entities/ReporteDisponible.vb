''' <summary>
''' The quantity Disponible of a product in a warehouse, held as a Double.
''' </summary>
Public Class ReporteDisponible
    Public Property IdAlmacen As Integer
    Public Property IdProducto As String
    Public Property Disponible As Double
End Class
