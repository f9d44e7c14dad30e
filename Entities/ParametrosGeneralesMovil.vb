''' <summary>
''' A general setting: an IdParametro with its Tipo and Descripcion.
''' </summary>
Public Class ParametrosGeneralesMovil
    Public Property IdParametro As Integer
    Public Property Tipo As String
    Public Property Descripcion As String
End Class
