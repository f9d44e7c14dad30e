Public Class DALOpcionesMovil
    Private ReadOnly db As New Conection

    ''' <summary>
    ''' Returns every mobile option, read from tblopcionmovil through the shared naming rule.
    ''' </summary>
    Public Function ListAll() As List(Of OpcionMovil)
        Return db.All(Of OpcionMovil)()
    End Function
End Class
