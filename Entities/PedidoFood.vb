''' <summary>
''' A food order of a seller and a user, with its lines in CollectionDetailOrder; its StatusType can
''' also be set through enuStatusType.
''' </summary>
Public Class PedidoFood
    Inherits EnuStatusEntity
    Public Property IdPedido As Long
    Public Property IdVendedor As String
    Public Property IdUsuario As String
    Public Property Descripcion As String
    Public Property Fecha As Date
    Public Property Estado As Integer
    Public Property CollectionDetailOrder As List(Of detPedidoFood)
End Class
