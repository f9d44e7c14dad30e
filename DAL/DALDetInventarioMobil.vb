''' <summary>
''' Stores an inventory detail line, updating or inserting by IdDetalle according to its StatusType.
''' </summary>
Public Class DALDetInventarioMobil
    Private ReadOnly db As New Conection

    Public Sub Save(det As DetInventarioMobil)
        db.Save("tbldetinventariomobil", det, "IdDetalle")
    End Sub
End Class
