''' <summary>
''' Returns every product photo row, read from tblproductofoto.
''' </summary>
Public Class DALProductoFoto
    Private ReadOnly db As New Conection

    Public Function listAll() As List(Of ProductoFoto)
        Return db.All(Of ProductoFoto)()
    End Function
End Class
