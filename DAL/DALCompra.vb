''' <summary>
''' Inserts a purchase; afterwards its IdCompra holds the number the database assigned.
''' </summary>
Public Class DALCompra
    Private ReadOnly db As New Conection

    Public Sub Insert(compra As Compras)
        db.Insert("tblcompras", compra, "IdCompra")
    End Sub
End Class
