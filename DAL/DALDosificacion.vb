Public Class DALDosificacion
    Private ReadOnly db As New Conection

    ' The invoice dosage set in the parameters of the device.
    Public Function searchAllofDefault(imei As String) As Dosificacion
        Return db.Find(Of Dosificacion)("select d.* from tbldosificacion d join tblparametromobil p on p.IdDosificacion=d.IdDosificacion where p.Imei=@p0", imei)
    End Function

    Public Sub UpdateDosificacion(dosificacion As Dosificacion)
        db.Update("tbldosificacion", dosificacion, "IdDosificacion")
    End Sub
End Class
