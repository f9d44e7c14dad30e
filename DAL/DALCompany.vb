''' <summary>
''' Finds the company with the given IdEmpresa, or gives Nothing when there is none.
''' </summary>
Public Class DALCompany
    Private ReadOnly db As New Conection

    Public Function searchAllofDefault(id As Integer) As Company
        Return db.Find(Of Company)("select * from tblcompany where IdEmpresa=@p0", id)
    End Function
End Class
