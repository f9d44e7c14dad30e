Public Class DALMotivos
    Private ReadOnly db As New Conection

    ''' <summary>
    ''' Returns every reason, read from tblmotivo through the shared naming rule.
    ''' </summary>
    Public Function listAll() As List(Of Motivo)
        Return db.All(Of Motivo)()
    End Function
End Class
