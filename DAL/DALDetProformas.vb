''' <summary>
''' Stores a proforma detail line, updating or inserting by IdDetalle according to StatusType.
''' </summary>
Public Class DALDetProformas
    Private ReadOnly db As New Conection

    Public Sub Save(det As DetProformas)
        db.Save("tbldetproformas", det, "IdDetalle")
    End Sub
End Class
