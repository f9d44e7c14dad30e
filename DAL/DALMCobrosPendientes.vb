''' <summary>
''' Finds a collector's open collection register and stores registers.
''' </summary>
Public Class DALMCobrosPendientes
    Private ReadOnly db As New Conection

    ' The collector's open day (not closed: estado 2), or Nothing.
    Public Function SearchByCobrador(idCobrador As String) As MCobrosPendientes
        Return db.Find(Of MCobrosPendientes)("select * from tblmcobrospendientes where idCobrador=@p0 and estado<>2", idCobrador)
    End Function

    Public Sub Save(movimiento As MCobrosPendientes)
        ' An inserted register gets its idRegistro from the database, and DALCobrosPendientes
        ' lists collections by that value.
        db.Save("tblmcobrospendientes", movimiento, "idRegistro")
    End Sub
End Class
