''' <summary>
''' Holds one day's invoice count and total, as DALFacturaLocal.GetVentasByDate produces them.
''' </summary>
Public Class CantVentas
    Public Property Fecha As Date
    Public Property Cantidad As Integer
    Public Property Total As Decimal
End Class
