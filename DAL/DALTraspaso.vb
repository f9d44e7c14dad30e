''' <summary>
''' Lists the transfers into a warehouse and inserts or saves transfer headers.
''' </summary>
Public Class DALTraspaso
    Private ReadOnly db As New Conection

    ' The transfers into the warehouse.
    Public Function ListByAlmacen(IdVendedor As String, IdAlmacen As Integer) As List(Of Traspaso)
        ' IdVendedor takes no part; only the destination warehouse filters.
        Return db.List(Of Traspaso)("select * from tbltraspaso where IdAlmacenDestino=@p0", IdAlmacen)
    End Function

    Public Sub InsertTraspasoEditorial(traspaso As Traspaso, company As Company)
        traspaso.IdEmpresa = company.IdEmpresa
        ' After this, IdTraspaso holds the new id, which DALDetTraspaso copies into each detail
        ' line.
        db.Insert("tbltraspaso", traspaso, "IdTraspaso")
    End Sub

    Public Sub Save(traspaso As Traspaso)
        db.Save("tbltraspaso", traspaso, "IdTraspaso")
    End Sub
End Class
