''' <summary>
''' Reads, inserts and deletes the detail lines of mobile orders, setting each line's SubTotal
''' before it is inserted.
''' </summary>
Public Class DALDetPedidoMovil
    Private ReadOnly db As New Conection

    Public Function ListByPedidoId(IdPedido As Long) As List(Of DetPedidoMovil)
        Return db.List(Of DetPedidoMovil)("select * from tbldetpedidomovil where IdPedido=@p0", IdPedido)
    End Function

    Public Sub SaveProcedure(det As DetPedidoMovil)
        ' Units times price: Cantidad 3 at Precio 2.50 stores a SubTotal of 7.50.
        det.SubTotal = det.Cantidad * det.Precio
        db.Insert("tbldetpedidomovil", det, "IdDetalle")
    End Sub

    ' Poultry is sold by weight.
    Public Sub SaveProcedureAvicola(det As DetPedidoMovil)
        ' Weight times price; Cantidad plays no part in this SubTotal.
        det.SubTotal = det.Peso * det.Precio
        db.Insert("tbldetpedidomovil", det, "IdDetalle")
    End Sub

    Public Sub DeleteDetailByIdPedido(IdPedido As Long)
        ' Removes every detail line of the order in one command.
        db.Execute("delete from tbldetpedidomovil where IdPedido=@p0", IdPedido)
    End Sub
End Class
