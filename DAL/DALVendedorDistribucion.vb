''' <summary>
''' Finds the distribution seller registered to a device IMEI, or gives Nothing when no row matches.
''' </summary>
Public Class DALVendedorDistribucion
    Private ReadOnly db As New Conection

    Public Function SearchByImei(imei As String) As VendedorDistribucion
        Return db.Find(Of VendedorDistribucion)("select * from tblvendedordistribucion where Imei=@p0", imei)
    End Function
End Class
