''' <summary>
''' A Ruta catalog entry: an IdRuta and its Descripcion.
''' </summary>
Public Class Ruta
    Public Property IdRuta As Integer
    Public Property Descripcion As String
End Class
