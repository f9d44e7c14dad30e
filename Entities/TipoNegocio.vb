''' <summary>
''' A TipoNegocio catalog entry: an IdTipoNegocio and its Descripcion.
''' </summary>
Public Class TipoNegocio
    Public Property IdTipoNegocio As Integer
    Public Property Descripcion As String
End Class
