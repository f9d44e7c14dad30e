''' <summary>
''' Stores a mobile order detail line, updating or inserting by IdDetalle according to StatusType.
''' </summary>
Public Class DALDetailOrderMobile
    Private ReadOnly db As New Conection

    Public Sub Save(det As DetOrderMobile)
        db.Save("tbldetordermobile", det, "IdDetalle")
    End Sub
End Class
