Public Class DALPedidoMovil
    Private ReadOnly db As New Conection

    Public Function ListByUserTransportista(IdTransportista As String) As List(Of PedidoMovil)
        Return db.List(Of PedidoMovil)("select * from tblpedidomovil where IdTransportista=@p0", IdTransportista)
    End Function

    Public Function getByIdPedido(id As Long) As PedidoMovil
        Return db.Find(Of PedidoMovil)("select * from tblpedidomovil where IdPedido=@p0", id)
    End Function

    ' The orders not yet paid in full of the distribution customers (c) that match the filter.
    Public Function ListByUserSaldosFiltrado(strFiltro As String) As List(Of PedidoMovil)
        Return db.List(Of PedidoMovil)("select p.* from tblpedidomovil p join tblclientesdistribucion c on c.IdCliente=p.IdCliente where p.Total > (select coalesce(sum(Monto),0) from tblpagocliente where IdVenta=p.IdPedido)" & strFiltro)
    End Function

    ' The customer's last order of that type, or an empty order.
    Public Function ListUltPedidosByCliente(IdCliente As String, tipo As Integer) As PedidoMovil
        Return If(db.Find(Of PedidoMovil)("select * from tblpedidomovil where IdCliente=@p0 and Tipo=@p1 order by IdPedido desc limit 1", IdCliente, tipo), New PedidoMovil)
    End Function

    ' Stores a new order for the transporter and sales warehouse of the seller's parameters.
    Public Sub SaveProcedure(pedido As PedidoMovil, parametro As ParametroMobil)
        pedido.IdTransportista = parametro.Par3
        pedido.IdAlmacen = parametro.IdAlmacenV
        db.Insert("tblpedidomovil", pedido, "IdPedido")
    End Sub

    Public Sub Save(pedido As PedidoMovil)
        db.Save("tblpedidomovil", pedido, "IdPedido")
    End Sub

    ' Stores the invoice of the order: its control code and number under the device's dosage.
    Public Sub InsertFactura(pedido As PedidoMovil, parametro As ParametroMobil)
        pedido.IdDosificacion = parametro.IdDosificacion
        db.Update("tblpedidomovil", pedido, "IdPedido")
    End Sub
End Class
