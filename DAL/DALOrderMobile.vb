''' <summary>
''' Stores mobile orders by IdPedido and finds one by that key, giving Nothing when it is absent.
''' </summary>
Public Class DALOrderMobile
    Private ReadOnly db As New Conection

    Public Sub Save(order As OrderMobile)
        db.Save("tblordermobile", order, "IdPedido")
    End Sub

    Public Function SearchById(id As Long) As OrderMobile
        Return db.Find(Of OrderMobile)("select * from tblordermobile where IdPedido=@p0", id)
    End Function
End Class
