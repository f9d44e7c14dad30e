''' <summary>
''' A Motivo catalog entry: an IdMotivo and its Descripcion.
''' </summary>
Public Class Motivo
    Public Property IdMotivo As Integer
    Public Property Descripcion As String
End Class
