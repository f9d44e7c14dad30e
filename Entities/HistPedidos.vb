''' <summary>
''' The order count and Total of one IdCliente over the days asked for, as api/clientes/histpedidos
''' answers them.
''' </summary>
Public Class HistPedidos
    Public Property IdCliente As String
    Public Property Tiempo As Integer
    Public Property CantPedidos As Integer
    Public Property Total As Decimal
End Class
