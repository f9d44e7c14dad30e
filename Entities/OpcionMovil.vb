''' <summary>
''' An OpcionMovil entry: an IdOpcion and its Descripcion.
''' </summary>
Public Class OpcionMovil
    Public Property IdOpcion As Integer
    Public Property Descripcion As String
End Class
