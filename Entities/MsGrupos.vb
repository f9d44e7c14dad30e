''' <summary>
''' An MsGrupos catalog entry: a string IdGrupo and its Descripcion.
''' </summary>
Public Class MsGrupos
    Public Property IdGrupo As String
    Public Property Descripcion As String
End Class
