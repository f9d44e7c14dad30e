''' <summary>
''' Stores a mobile inventory, updating or inserting by IdInventario according to StatusType.
''' </summary>
Public Class DALInventarioMobil
    Private ReadOnly db As New Conection

    Public Sub Save(inventario As InventarioMobil)
        db.Save("tblinventariomobil", inventario, "IdInventario")
    End Sub
End Class
