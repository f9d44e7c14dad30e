''' <summary>
''' One line of a Traspaso, held in its collectionDetTraspaso: a product and its Cantidad.
''' </summary>
Public Class DetailTraspaso
    Public Property IdDetalle As Long
    Public Property IdTraspaso As Long
    Public Property IdEmpresa As Integer
    Public Property IdProducto As String
    Public Property Cantidad As Decimal
End Class
