Public Class DALTipoNota
    Private ReadOnly db As New Conection

    ''' <summary>
    ''' Returns every note type, read from tbltiponota.
    ''' </summary>
    Public Function ListAll() As List(Of TipoNota)
        Return db.All(Of TipoNota)()
    End Function
End Class
