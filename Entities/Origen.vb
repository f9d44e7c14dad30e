''' <summary>
''' An Origen catalog entry: an IdOrigen and its Descripcion.
''' </summary>
Public Class Origen
    Public Property IdOrigen As Integer
    Public Property Descripcion As String
End Class
