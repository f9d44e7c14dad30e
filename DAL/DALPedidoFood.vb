''' <summary>
''' Reads food orders, stores them and their detail lines, and reports the highest order number.
''' </summary>
Public Class DALPedidoFood
    Private ReadOnly db As New Conection

    Public Function ListPedidoFood() As List(Of PedidoFood)
        Return db.All(Of PedidoFood)()
    End Function

    Public Function ListPedidoFood(id As Long) As List(Of PedidoFood)
        ' Filters by IdPedido, so the list holds at most the rows with that one id.
        Return db.List(Of PedidoFood)("select * from tblpedidofood where IdPedido=@p0", id)
    End Function

    Public Function ListPedidoFoodByIdUsuario(id As String) As List(Of PedidoFood)
        Return db.List(Of PedidoFood)("select * from tblpedidofood where IdUsuario=@p0", id)
    End Function

    Public Function SearchById(id As Long) As PedidoFood
        Return db.Find(Of PedidoFood)("select * from tblpedidofood where IdPedido=@p0", id)
    End Function

    Public Sub Save(pedido As PedidoFood)
        ' Save may update by IdPedido. InsertPedidoFood always issues an insert and takes the new
        ' IdPedido.
        db.Save("tblpedidofood", pedido, "IdPedido")
    End Sub

    Public Sub InsertPedidoFood(pedido As PedidoFood)
        db.Insert("tblpedidofood", pedido, "IdPedido")
    End Sub

    Public Sub InsertDetPedidoFood(det As detPedidoFood)
        ' The detail's IdDetalle is set from the database. Its IdPedido must already be filled in
        ' by the caller.
        db.Insert("tbldetpedidofood", det, "IdDetalle")
    End Sub

    Public Function FindMaxId() As Long
        ' The highest IdPedido stored, or 0 when the table is empty.
        Return db.MaxId("tblpedidofood", "IdPedido")
    End Function
End Class
