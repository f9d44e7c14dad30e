''' <summary>
''' Returns every price list, read from tbllistaprecio through the shared naming rule.
''' </summary>
Public Class DALListaPrecio
    Private ReadOnly db As New Conection

    Public Function listAll() As List(Of ListaPrecio)
        Return db.All(Of ListaPrecio)()
    End Function
End Class
