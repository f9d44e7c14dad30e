''' <summary>
''' A TipoNota catalog entry: an IdTipoNota and its Descripcion.
''' </summary>
Public Class TipoNota
    Public Property IdTipoNota As Integer
    Public Property Descripcion As String
End Class
