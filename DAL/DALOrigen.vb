Public Class DALOrigen
    Private ReadOnly db As New Conection

    ''' <summary>
    ''' Returns every origin, read from tblorigen through the shared naming rule.
    ''' </summary>
    Public Function listAll() As List(Of Origen)
        Return db.All(Of Origen)()
    End Function
End Class
