''' <summary>
''' A Vendedor that also has an Imei, which api/clientes/distribucion/listfilter looks up.
''' </summary>
Public Class VendedorDistribucion
    Inherits Vendedor
    Public Property Imei As String
End Class
