''' <summary>
''' Returns every local group, read from tblgrupolocal through the shared naming rule.
''' </summary>
Public Class DALGrupoLocal
    Private ReadOnly db As New Conection

    Public Function ListAll() As List(Of GrupoLocal)
        Return db.All(Of GrupoLocal)()
    End Function
End Class
