''' <summary>
''' A pending balance, montoSaldo, on an IdVenta for a collector and an idGestion; opening a
''' collector's day lists these rows and sums them.
''' </summary>
Public Class QuasadexCobros
    Public Property IdRegistro As Long
    Public Property idCobrador As String
    Public Property idGestion As Integer
    Public Property IdCliente As String
    Public Property Nombre As String
    Public Property IdVenta As Long
    Public Property montoSaldo As Decimal
End Class
