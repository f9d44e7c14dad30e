''' <summary>
''' Finds a mobile visit by its IdCodigo, or gives Nothing when no row has that code.
''' </summary>
Public Class DALVisitaMovil
    Private ReadOnly db As New Conection

    Public Function GetVisitaMovil(IdCodigo As Integer) As VisitaMovil
        Return db.Find(Of VisitaMovil)("select * from tblvisitamovil where IdCodigo=@p0", IdCodigo)
    End Function
End Class
