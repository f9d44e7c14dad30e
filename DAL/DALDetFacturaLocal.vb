''' <summary>
''' Lists the detail lines of one local invoice by IdFactura; an invoice with no lines gives an
''' empty list.
''' </summary>
Public Class DALDetFacturaLocal
    Private ReadOnly db As New Conection

    Public Function ListAllByFactura(IdFactura As Long) As List(Of DetFacturaLocal)
        Return db.List(Of DetFacturaLocal)("select * from tbldetfacturalocal where IdFactura=@p0", IdFactura)
    End Function
End Class
