Public Class DALUserPath
    Private ReadOnly db As New Conection

    Public Sub Save(path As UserPath)
        db.Save("tbluserpath", path, "IdRegistro")
    End Sub

    Public Function FindMaxId() As Long
        Return db.MaxId("tbluserpath", "IdRegistro")
    End Function
End Class
