''' <summary>
''' Pairs the Imei of a device with an IdUsuario.
''' </summary>
Public Class UserImei
    Public Property Imei As String
    Public Property IdUsuario As String
End Class
