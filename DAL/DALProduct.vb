''' <summary>
''' Finds a product by IdProducto, or gives Nothing when there is none.
''' </summary>
Public Class DALProduct
    Private ReadOnly db As New Conection

    Public Function SearchById(id As String) As Product
        Return db.Find(Of Product)("select * from tblproduct where IdProducto=@p0", id)
    End Function
End Class
