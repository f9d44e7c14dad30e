Public Class DALOrderMobile
    Private ReadOnly db As New Conection

    Public Sub Save(order As OrderMobile)
        db.Save("tblordermobile", order, "IdPedido")
    End Sub

    Public Function FindMaxId() As Long
        Return db.MaxId("tblordermobile", "IdPedido")
    End Function

    Public Function SearchById(id As Long) As OrderMobile
        Return db.Find(Of OrderMobile)("select * from tblordermobile where IdPedido=@p0", id)
    End Function
End Class
