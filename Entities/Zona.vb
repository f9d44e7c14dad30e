''' <summary>
''' A Zona catalog entry: an IdZona and its Descripcion.
''' </summary>
Public Class Zona
    Public Property IdZona As Integer
    Public Property Descripcion As String
End Class
