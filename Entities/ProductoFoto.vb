''' <summary>
''' The Foto of a product, kept as a string under its IdProducto.
''' </summary>
Public Class ProductoFoto
    Public Property IdProducto As String
    Public Property Foto As String
End Class
