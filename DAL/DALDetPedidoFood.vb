''' <summary>
''' Lists the detail lines of one food order by IdPedido, or an empty list when it has none.
''' </summary>
Public Class DALDetPedidoFood
    Private ReadOnly db As New Conection

    Public Function ListDetPedidoFood(IdPedido As Long) As List(Of detPedidoFood)
        Return db.List(Of detPedidoFood)("select * from tbldetpedidofood where IdPedido=@p0", IdPedido)
    End Function
End Class
