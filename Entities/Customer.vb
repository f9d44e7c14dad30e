''' <summary>
''' Customer of a seller, matched through IdVendedor.
''' </summary>
Public Class Customer
    Public Property IdCustomer As Integer
    Public Property Nombre As String
    Public Property IdVendedor As String
End Class
