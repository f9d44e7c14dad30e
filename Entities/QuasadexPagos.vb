''' <summary>
''' A payment taken by a collector; api/quasadexpagos answers only the rows that match the
''' collector's idGestion and idSucursal.
''' </summary>
Public Class QuasadexPagos
    Public Property idPago As Long
    Public Property idCobrador As String
    Public Property idGestion As Integer
    Public Property idSucursal As Integer
    Public Property IdCliente As String
    Public Property monto As Decimal
    Public Property fecha As Date
End Class
