''' <summary>
''' Inserts a process log entry and sets its IdLog from the database.
''' </summary>
Public Class DALLogProceso
    Private ReadOnly db As New Conection

    Public Sub Save(log As LogProceso)
        db.Insert("tbllogproceso", log, "IdLog")
    End Sub
End Class
