''' <summary>
''' Reads distribution customers and a customer's recent mobile-order totals, and updates a customer
''' in both customer tables.
''' </summary>
Public Class DALCLientesDistribucion
    Private ReadOnly db As New Conection

    Public Function listAll() As List(Of ClientesDistribucion)
        Return db.All(Of ClientesDistribucion)()
    End Function

    Public Function listAllFilter(idSucursal As Integer) As List(Of ClientesDistribucion)
        Return db.List(Of ClientesDistribucion)("select * from tblclientesdistribucion where IdSucursal=@p0", idSucursal)
    End Function

    ' The count and amount of the customer's mobile orders of the last days given.
    Public Function getHistPedidos(tiempo As Integer, IdCliente As String) As HistPedidos
        ' @p0 is a day count: tiempo 7 keeps orders dated within the last seven days. With no
        ' orders, the aggregate still returns one row, with CantPedidos 0 and Total 0.
        Return db.Find(Of HistPedidos)("select @p1 as IdCliente, @p0 as Tiempo, count(*) as CantPedidos, coalesce(sum(Total),0) as Total from tblpedidomovil where IdCliente=@p1 and Fecha >= now() - @p0 * interval '1 day'", tiempo, IdCliente)
    End Function

    Public Sub UpdateClientes(cliente As ClientesDistribucion)
        ' Update leaves IdCliente out of the set list and matches on it in the where clause. Each
        ' table receives only the properties it has columns for, so a field held in just one table
        ' is written only there.
        db.Update("tblclientes", cliente, "IdCliente")
        db.Update("tblclientesdistribucion", cliente, "IdCliente")
    End Sub

    ' An empty customer when there is none with that id.
    Public Function getByIdCliente(id As String) As ClientesDistribucion
        Return If(db.Find(Of ClientesDistribucion)("select * from tblclientesdistribucion where IdCliente=@p0", id), New ClientesDistribucion)
    End Function
End Class
