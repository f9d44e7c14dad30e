''' <summary>
''' Reads price-list product rows: all of them, those of one warehouse, or one row by IdTipo.
''' </summary>
Public Class DALListaPrecioProducto
    Private ReadOnly db As New Conection

    Public Function listAll() As List(Of ListaPrecioProducto)
        Return db.All(Of ListaPrecioProducto)()
    End Function

    Public Function listAllByIdAlmacen(IdAlmacen As Integer) As List(Of ListaPrecioProducto)
        Return db.List(Of ListaPrecioProducto)("select * from tbllistaprecioproducto where IdAlmacen=@p0", IdAlmacen)
    End Function

    Public Function SearchById(IdTipo As Integer) As ListaPrecioProducto
        ' Find keeps only the first row. If several rows share an IdTipo, which one comes back
        ' depends on the database's row order.
        Return db.Find(Of ListaPrecioProducto)("select * from tbllistaprecioproducto where IdTipo=@p0", IdTipo)
    End Function
End Class
