''' <summary>
''' A user: a string IdUsuario and a Nombre.
''' </summary>
Public Class User
    Public Property IdUsuario As String
    Public Property Nombre As String
End Class
