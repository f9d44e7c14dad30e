''' <summary>
''' Lists transfer detail lines and inserts new ones tied to a transfer and a company.
''' </summary>
Public Class DALDetTraspaso
    Private ReadOnly db As New Conection

    Public Function ListByIdTraspaso(id As Long) As List(Of DetailTraspaso)
        Return db.List(Of DetailTraspaso)("select * from tbldetailtraspaso where IdTraspaso=@p0", id)
    End Function

    Public Sub InsertDetTraspasoEditorial(traspaso As Traspaso, det As DetailTraspaso, company As Company)
        ' The transfer must already carry its IdTraspaso, as DALTraspaso sets it on insert, so the
        ' line points at the stored header.
        det.IdTraspaso = traspaso.IdTraspaso
        det.IdEmpresa = company.IdEmpresa
        db.Insert("tbldetailtraspaso", det, "IdDetalle")
    End Sub
End Class
