''' <summary>
''' An order header for a customer and a user, with tipoPago and total. Its lines are in
''' collectionDetailOrder and its Save action is in StatusType.
''' </summary>
Public Class OrderMobile
    Public Property IdPedido As Long
    Public Property IdCliente As String
    Public Property IdUsuario As String
    Public Property Fecha As Date
    Public Property tipoPago As String
    Public Property total As Decimal
    Public Property StatusType As Enumerator.StatusType
    Public Property collectionDetailOrder As List(Of DetOrderMobile)
End Class
