''' <summary>
''' Stores a user path point, updating or inserting by IdRegistro according to StatusType.
''' </summary>
Public Class DALUserPath
    Private ReadOnly db As New Conection

    Public Sub Save(path As UserPath)
        db.Save("tbluserpath", path, "IdRegistro")
    End Sub
End Class
