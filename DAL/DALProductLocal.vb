''' <summary>
''' Finds a local product by id, or lists local products that have a given Estado.
''' </summary>
Public Class DALProductLocal
    Private ReadOnly db As New Conection

    Public Function SearchById(id As Integer) As ProductLocal
        Return db.Find(Of ProductLocal)("select * from tblproductlocal where IdProducto=@p0", id)
    End Function

    ''' <summary>
    ''' The Estado value is compared exactly, so each call returns products of just one state.
    ''' </summary>
    Public Function lstProducts(estado As Integer) As List(Of ProductLocal)
        Return db.List(Of ProductLocal)("select * from tblproductlocal where Estado=@p0", estado)
    End Function
End Class
