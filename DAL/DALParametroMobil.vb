''' <summary>
''' Finds a device's mobile parameters by IMEI or by seller. searchAllofDefault is the IMEI search
''' under another name.
''' </summary>
Public Class DALParametroMobil
    Private ReadOnly db As New Conection

    Public Function searchByImei(imei As String) As ParametroMobil
        Return db.Find(Of ParametroMobil)("select * from tblparametromobil where Imei=@p0", imei)
    End Function

    Public Function searchAllofDefault(imei As String) As ParametroMobil
        Return searchByImei(imei)
    End Function

    Public Function searchByIdVendedor(IdVendedor As String) As ParametroMobil
        ' If a seller has several parameter rows, only the first row found comes back.
        Return db.Find(Of ParametroMobil)("select * from tblparametromobil where IdVendedor=@p0", IdVendedor)
    End Function
End Class
