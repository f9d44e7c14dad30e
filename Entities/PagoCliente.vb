''' <summary>
''' A customer payment against an IdVenta: its Numero, Descripcion, Monto and Fecha.
''' </summary>
Public Class PagoCliente
    Public Property IdPago As Long
    Public Property IdVenta As Long
    Public Property IdCliente As String
    Public Property Numero As Integer
    Public Property Descripcion As String
    Public Property Monto As Decimal
    Public Property Fecha As Date
End Class
