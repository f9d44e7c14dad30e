''' <summary>
''' Lists the customers tied to a seller through IdVendedor; an unknown seller gives an empty list.
''' </summary>
Public Class DALCustomer
    Private ReadOnly db As New Conection

    ' The customers of a seller.
    Public Function ListCustomers(id As String) As List(Of Customer)
        Return db.List(Of Customer)("select * from tblcustomer where IdVendedor=@p0", id)
    End Function
End Class
