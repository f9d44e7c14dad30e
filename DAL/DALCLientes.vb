''' <summary>
''' Reads customers from tblclientes and writes them there, and also to tblclientesdistribucion for
''' distribution customers. Each call goes through the class's own Conection, which opens a new
''' connection per command. Queries fill Clientes properties by column name, and inserts store only
''' the properties that the target table has columns for.
''' </summary>
Public Class DALCLientes
    Private ReadOnly db As New Conection

    Public Function listAll() As List(Of Clientes)
        Return db.All(Of Clientes)()
    End Function

    Public Function listProveedores() As List(Of Clientes)
        ' The customer type is compared as text, so only rows whose IdTipoCliente is exactly
        ' PROVEEDOR come back.
        Return db.List(Of Clientes)("select * from tblclientes where IdTipoCliente=@p0", "PROVEEDOR")
    End Function

    Public Function listAllBySucursal(idSucursal As Integer) As List(Of Clientes)
        Return db.List(Of Clientes)("select * from tblclientes where IdSucursal=@p0", idSucursal)
    End Function

    Public Function searchByNit(IdCliente As String) As Clientes
        Return db.Find(Of Clientes)("select * from tblclientes where IdCliente=@p0", IdCliente)
    End Function

    ' A distribution customer is a customer too: it is stored in both tables.
    Public Sub Save(cliente As ClientesDistribucion)
        ' No key is passed, so IdCliente is written as given. Each table takes only the properties
        ' it has columns for. The two inserts run as separate commands, so if the second fails,
        ' the first row stays stored.
        db.Insert("tblclientes", cliente)
        db.Insert("tblclientesdistribucion", cliente)
    End Sub

    Public Sub SaveWithOutPriceList(cliente As Clientes)
        ' Nothing is stored as a database null, so the new row has no price list.
        cliente.IdTablaPrecio = Nothing
        db.Insert("tblclientes", cliente)
    End Sub

    Public Sub UpdateClientePosicion(cliente As Clientes)
        ' The same position goes to both tables. A customer that is missing from either table
        ' updates no row there.
        For Each table In {"tblclientes", "tblclientesdistribucion"}
            db.Execute("update " & table & " set Latitud=@p0, Longitud=@p1 where IdCliente=@p2", cliente.Latitud, cliente.Longitud, cliente.IdCliente)
        Next
    End Sub
End Class
