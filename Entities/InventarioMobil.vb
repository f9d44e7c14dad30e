''' <summary>
''' An inventory count by a seller in a warehouse, with its lines in lstDetailInventarioMobil.
''' api/inventariomobil stores it with Estado 1, whatever Estado is sent.
''' </summary>
Public Class InventarioMobil
    Public Property IdInventario As Long
    Public Property IdVendedor As String
    Public Property IdAlmacen As Integer
    Public Property Fecha As Date
    Public Property Estado As Integer
    Public Property StatusType As Enumerator.StatusType
    Public Property lstDetailInventarioMobil As List(Of DetInventarioMobil)
End Class
