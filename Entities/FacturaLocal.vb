''' <summary>
''' A FacturaLocal header with NroFactura, IdUsuario, Fecha and Total, whose lines are held in
''' collectionDetFacturasLocal.
''' </summary>
Public Class FacturaLocal
    Public Property IdFactura As Long
    Public Property NroFactura As Long
    Public Property IdUsuario As String
    Public Property Fecha As Date
    Public Property Total As Decimal
    Public Property collectionDetFacturasLocal As List(Of DetFacturaLocal)
End Class
