''' <summary>
''' Looks up one sales customer by its Nit, giving Nothing when no row of tblclienteventa matches.
''' </summary>
Public Class DALCLienteVenta
    Private ReadOnly db As New Conection

    Public Function searchByNit(id As String) As ClienteVenta
        Return db.Find(Of ClienteVenta)("select * from tblclienteventa where Nit=@p0", id)
    End Function
End Class
