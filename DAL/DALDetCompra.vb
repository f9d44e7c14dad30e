''' <summary>
''' Inserts one purchase detail line and sets its IdDetalle from the database.
''' </summary>
Public Class DALDetCompra
    Private ReadOnly db As New Conection

    Public Sub Insert(det As DetailCompras)
        db.Insert("tbldetailcompras", det, "IdDetalle")
    End Sub
End Class
