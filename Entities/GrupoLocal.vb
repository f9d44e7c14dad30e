''' <summary>
''' A GrupoLocal catalog entry: a numeric IdGrupo and its Descripcion.
''' </summary>
Public Class GrupoLocal
    Public Property IdGrupo As Integer
    Public Property Descripcion As String
End Class
