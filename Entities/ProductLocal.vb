''' <summary>
''' A product with a numeric IdProducto, its IdGrupo, Impresora and Estado; each detPedidoFood line
''' carries one.
''' </summary>
Public Class ProductLocal
    Public Property IdProducto As Integer
    Public Property Descripcion As String
    Public Property Precio As Decimal
    Public Property IdGrupo As Integer
    Public Property Impresora As String
    Public Property Estado As Integer
End Class
