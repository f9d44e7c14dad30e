Public Class DALMsGrupos
    Private ReadOnly db As New Conection

    ''' <summary>
    ''' Returns every group, read from tblmsgrupos through the shared naming rule.
    ''' </summary>
    Public Function ListAll() As List(Of MsGrupos)
        Return db.All(Of MsGrupos)()
    End Function
End Class
