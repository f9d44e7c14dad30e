''' <summary>
''' A Dosificacion row with its NroAutorizacion, Llave, NroFactura and FechaLimite.
''' </summary>
Public Class Dosificacion
    Public Property IdDosificacion As Integer
    Public Property NroAutorizacion As String
    Public Property Llave As String
    Public Property NroFactura As Long
    Public Property FechaLimite As Date
End Class
