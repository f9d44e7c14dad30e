''' <summary>
''' A purchase line, stored in tbldetailcompras under its IdCompra, with an IdEmpresa and an
''' IdSucursal on each line.
''' </summary>
Public Class DetailCompras
    Public Property IdDetalle As Long
    Public Property IdCompra As Long
    Public Property IdEmpresa As Integer
    Public Property IdSucursal As Integer
    Public Property IdProducto As String
    Public Property Cantidad As Decimal
    Public Property Precio As Decimal
End Class
