Public Class DALTipoNegocio
    Private ReadOnly db As New Conection

    ''' <summary>
    ''' Returns every business type, read from tbltiponegocio.
    ''' </summary>
    Public Function listAll() As List(Of TipoNegocio)
        Return db.All(Of TipoNegocio)()
    End Function
End Class
