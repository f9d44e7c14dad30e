Public Class DALEnvioFood
    Private ReadOnly db As New Conection

    ' The user's deliveries sent (Estado 2) and not yet received.
    Public Function ListEnvioFood(id As String) As List(Of EnvioFood)
        Return db.List(Of EnvioFood)("select * from tblenviofood where IdUsuario=@p0 and Estado=2", id)
    End Function

    Public Sub Save(envio As EnvioFood)
        db.Save("tblenviofood", envio, "IdEnvio")
    End Sub
End Class
