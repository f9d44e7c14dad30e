Public Class DALReporteDisponible
    Private ReadOnly db As New Conection

    ' The stock of each product in the warehouse.
    Public Function listAll(IdAlmacen As Integer) As List(Of ReporteDisponible)
        Return db.List(Of ReporteDisponible)("select IdAlmacen, IdProducto, sum(stock) as Disponible from tblstock where IdAlmacen=@p0 and IdProducto is not null group by IdAlmacen, IdProducto", IdAlmacen)
    End Function
End Class
