''' <summary>
''' A Traspaso header for a company and a seller between IdAlmacenOrigen and IdAlmacenDestino. Its
''' lines are in collectionDetTraspaso and its Save action is in StatusType.
''' </summary>
Public Class Traspaso
    Public Property IdTraspaso As Long
    Public Property IdEmpresa As Integer
    Public Property IdVendedor As String
    Public Property IdAlmacenOrigen As Integer
    Public Property IdAlmacenDestino As Integer
    Public Property Fecha As Date
    Public Property Descripcion As String
    Public Property StatusType As Enumerator.StatusType
    Public Property collectionDetTraspaso As List(Of DetailTraspaso)
End Class
