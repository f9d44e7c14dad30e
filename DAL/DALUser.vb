''' <summary>
''' Finds a user by IdUsuario, or gives Nothing when there is none.
''' </summary>
Public Class DALUser
    Private ReadOnly db As New Conection

    Public Function SearchById(IdUsuario As String) As User
        Return db.Find(Of User)("select * from tbluser where IdUsuario=@p0", IdUsuario)
    End Function
End Class
