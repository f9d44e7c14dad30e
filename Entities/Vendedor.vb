''' <summary>
''' A seller with an idSucursal; api/clientes/list/{seller} lists the customers of that branch.
''' </summary>
Public Class Vendedor
    Public Property IdVendedor As String
    Public Property Nombre As String
    Public Property idSucursal As Integer
End Class
