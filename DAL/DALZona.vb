''' <summary>
''' Returns every zone, read from tblzona through the shared naming rule.
''' </summary>
Public Class DALZona
    Private ReadOnly db As New Conection

    Public Function listAll() As List(Of Zona)
        Return db.All(Of Zona)()
    End Function
End Class
