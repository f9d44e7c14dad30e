''' <summary>
''' Finds a collector by idCobrador. SearchById only forwards to SearchByIdCobrador, and both give
''' Nothing when there is no match.
''' </summary>
Public Class DALCobrador
    Private ReadOnly db As New Conection

    Public Function SearchById(id As String) As Cobrador
        Return SearchByIdCobrador(id)
    End Function

    Public Function SearchByIdCobrador(id As String) As Cobrador
        Return db.Find(Of Cobrador)("select * from tblcobrador where idCobrador=@p0", id)
    End Function
End Class
