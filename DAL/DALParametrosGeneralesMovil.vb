Public Class DALParametrosGeneralesMovil
    Private ReadOnly db As New Conection

    ''' <summary>
    ''' Returns every general mobile parameter row, read from tblparametrosgeneralesmovil.
    ''' </summary>
    Public Function ListAll() As List(Of ParametrosGeneralesMovil)
        Return db.All(Of ParametrosGeneralesMovil)()
    End Function
End Class
