Public Class PedidoFood
    Public Property IdPedido As Long
    Public Property IdVendedor As String
    Public Property IdUsuario As String
    Public Property Descripcion As String
    Public Property Fecha As Date
    Public Property Estado As Integer
    Public Property StatusType As Enumerator.StatusType

    ' The same value as StatusType, under the name that some callers use.
    Public Property enuStatusType As Enumerator.StatusType
        Get
            Return StatusType
        End Get
        Set(value As Enumerator.StatusType)
            StatusType = value
        End Set
    End Property
    Public Property CollectionDetailOrder As List(Of detPedidoFood)
End Class
