''' <summary>
''' Purchase header; DALCompra inserts it and fills IdCompra.
''' </summary>
Public Class Compras
    Public Property IdCompra As Long
    Public Property IdEmpresa As Integer
    Public Property IdUsuario As Integer
    Public Property IdAlmacen As Integer
    Public Property IdProveedor As String
    Public Property Fecha As Date
    Public Property Total As Decimal
    Public Property StatusType As Enumerator.StatusType
    ''' <summary>
    ''' Insert stores only properties that have a same-named column in tblcompras, so the detail
    ''' lines are inserted through DALDetCompra.
    ''' </summary>
    Public Property lstCompraDetail As List(Of DetailCompras)
End Class
