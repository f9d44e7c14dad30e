''' <summary>
''' One position of a user, Latitud and Longitud at a Fecha, with the Save action in StatusType.
''' </summary>
Public Class UserPath
    Public Property IdRegistro As Long
    Public Property IdUsuario As String
    Public Property Latitud As Double
    Public Property Longitud As Double
    Public Property Fecha As Date
    Public Property StatusType As Enumerator.StatusType
End Class
