''' <summary>
''' Stores a proforma, updating or inserting by IdProforma according to StatusType.
''' </summary>
Public Class DALProformas
    Private ReadOnly db As New Conection

    Public Sub Save(proforma As Proformas)
        db.Save("tblproformas", proforma, "IdProforma")
    End Sub
End Class
