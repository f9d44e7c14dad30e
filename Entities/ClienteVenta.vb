''' <summary>
''' Holds the tax number and business name of a sales customer.
''' </summary>
Public Class ClienteVenta
    Public Property Nit As String
    Public Property RazonSocial As String
End Class
