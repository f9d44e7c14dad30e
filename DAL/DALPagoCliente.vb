''' <summary>
''' Inserts customer payments and lists the payments made against an order.
''' </summary>
Public Class DALPagoCliente
    Private ReadOnly db As New Conection

    Public Sub InsertPagoCliente(pago As PagoCliente)
        db.Insert("tblpagocliente", pago, "IdPago")
    End Sub

    Public Function ListByIdPedido(IdPedido As Long) As List(Of PagoCliente)
        ' Payments link to the order through IdVenta, which here receives the order id.
        Return db.List(Of PagoCliente)("select * from tblpagocliente where IdVenta=@p0", IdPedido)
    End Function
End Class
