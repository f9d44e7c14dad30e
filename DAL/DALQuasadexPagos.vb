''' <summary>
''' Lists a collector's payments, narrowed to one management period and one branch.
''' </summary>
Public Class DALQuasadexPagos
    Private ReadOnly db As New Conection

    Public Function ListQuasadexPagos(id As String, idGestion As Integer, idSucursal As Integer) As List(Of QuasadexPagos)
        Return db.List(Of QuasadexPagos)("select * from tblquasadexpagos where idCobrador=@p0 and idGestion=@p1 and idSucursal=@p2", id, idGestion, idSucursal)
    End Function
End Class
