''' <summary>
''' Stores pending collections and lists the ones that belong to a collection register.
''' </summary>
Public Class DALCobrosPendientes
    Private ReadOnly db As New Conection

    Public Sub Save(cobro As CobrosPendientes)
        ' Updates by idCobro when StatusType marks an update; otherwise it inserts and takes the
        ' new idCobro.
        db.Save("tblcobrospendientes", cobro, "idCobro")
    End Sub

    Public Function ListCobrosByIdRegistro(idRegistro As Long) As List(Of CobrosPendientes)
        Return db.List(Of CobrosPendientes)("select * from tblcobrospendientes where idRegistro=@p0", idRegistro)
    End Function
End Class
