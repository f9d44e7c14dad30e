Public Class DALQuasadexCobros
    Private ReadOnly db As New Conection

    ' The collections pending for the collector in the management period.
    Public Function ListPedidoFood(id As String, idGestion As Integer) As List(Of QuasadexCobros)
        Return db.List(Of QuasadexCobros)("select * from tblquasadexcobros where idCobrador=@p0 and idGestion=@p1", id, idGestion)
    End Function
End Class
