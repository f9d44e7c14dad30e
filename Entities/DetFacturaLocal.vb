''' <summary>
''' One line of a local invoice, tied by IdFactura.
''' </summary>
Public Class DetFacturaLocal
    Public Property IdDetalle As Long
    Public Property IdFactura As Long
    Public Property IdProducto As Integer
    Public Property Cantidad As Decimal
    Public Property Precio As Decimal
    ''' <summary>
    ''' Filled only when the query has a column of this name; otherwise it stays Nothing.
    ''' </summary>
    Public Property ProductLocal As ProductLocal
End Class
