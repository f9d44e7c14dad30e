Public Class DALRutas
    Private ReadOnly db As New Conection

    ''' <summary>
    ''' Returns every route, read from tblruta through the shared naming rule.
    ''' </summary>
    Public Function listAll() As List(Of Ruta)
        Return db.All(Of Ruta)()
    End Function
End Class
