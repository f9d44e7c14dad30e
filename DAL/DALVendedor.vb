''' <summary>
''' Finds a seller by IdVendedor, or gives Nothing when there is none.
''' </summary>
Public Class DALVendedor
    Private ReadOnly db As New Conection

    Public Function SearchByIdVendedor(id As String) As Vendedor
        Return db.Find(Of Vendedor)("select * from tblvendedor where IdVendedor=@p0", id)
    End Function
End Class
